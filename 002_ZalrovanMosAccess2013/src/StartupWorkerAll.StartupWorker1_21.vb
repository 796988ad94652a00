' Startup opens query 部署集計 in normal view with edit mode.
Imports Zalrovan.Mos.Core

Public Class StartupWorker1_21
    Inherits AbstractAccessStartupWorker

    Public Overrides Sub InitializeStartup()
        OpenQueryWithDataView("部署集計")
    End Sub
End Class
