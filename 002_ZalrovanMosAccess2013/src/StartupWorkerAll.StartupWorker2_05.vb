' Startup opens table 会員名簿 in Design view, property sheet hidden.
Imports Zalrovan.Mos.Core

Public Class StartupWorker2_05
    Inherits AbstractAccessStartupWorker

    Public Overrides Sub InitializeStartup()
        OpenTableWithDesignView("会員名簿")
    End Sub
End Class
