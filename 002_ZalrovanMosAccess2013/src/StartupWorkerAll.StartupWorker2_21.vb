' Opens query 日数10日以上の外国語 in Design view and hides the property sheet.
Imports Zalrovan.Mos.Core

Public Class StartupWorker2_21
    Inherits AbstractAccessStartupWorker

    Public Overrides Sub InitializeStartup()
        OpenQueryWithDesignView("日数10日以上の外国語")
    End Sub
End Class
