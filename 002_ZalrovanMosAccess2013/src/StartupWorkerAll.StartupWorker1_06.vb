' Startup opens table 会議室 in Design view, property sheet hidden.
Imports Zalrovan.Mos.Core

Public Class StartupWorker1_06
    Inherits AbstractAccessStartupWorker

    Public Overrides Sub InitializeStartup()
        OpenTableWithDesignView("会議室")
    End Sub
End Class
