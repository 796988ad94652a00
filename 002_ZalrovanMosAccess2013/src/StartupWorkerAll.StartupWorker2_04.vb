' Startup opens table 会員名簿 in normal view with edit mode.
Imports Zalrovan.Mos.Core

Public Class StartupWorker2_04
    Inherits AbstractAccessStartupWorker

    Public Overrides Sub InitializeStartup()
        OpenTableWithDataView("会員名簿")
    End Sub
End Class
