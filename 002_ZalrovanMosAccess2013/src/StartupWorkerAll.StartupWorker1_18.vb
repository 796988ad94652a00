' Startup opens query 大会議室抽出 in normal view with edit mode.
Imports Zalrovan.Mos.Core

Public Class StartupWorker1_18
    Inherits AbstractAccessStartupWorker

    Public Overrides Sub InitializeStartup()
        OpenQueryWithDataView("大会議室抽出")
    End Sub
End Class
