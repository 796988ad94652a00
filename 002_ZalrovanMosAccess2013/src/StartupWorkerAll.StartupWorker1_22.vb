' Opens query 部署集計 in Design view with the property sheet hidden.
Imports Zalrovan.Mos.Core

Public Class StartupWorker1_22
    Inherits AbstractAccessStartupWorker

    Public Overrides Sub InitializeStartup()
        OpenQueryWithDesignView("部署集計")
    End Sub
End Class
