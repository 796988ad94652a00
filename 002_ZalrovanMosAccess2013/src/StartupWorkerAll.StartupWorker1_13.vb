' Startup opens table 会議室予約 in normal view with edit mode.
Imports Zalrovan.Mos.Core

Public Class StartupWorker1_13
    Inherits AbstractAccessStartupWorker

    Public Overrides Sub InitializeStartup()
        OpenTableWithDataView("会議室予約")
    End Sub
End Class
