' Opens query 大会議室抽出 in Design view, property sheet hidden.
Imports Zalrovan.Mos.Core

Public Class StartupWorker1_19
    Inherits AbstractAccessStartupWorker

    Public Overrides Sub InitializeStartup()
        OpenQueryWithDesignView("大会議室抽出")
    End Sub
End Class
