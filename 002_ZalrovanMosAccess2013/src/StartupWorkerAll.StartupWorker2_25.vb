' Opens query コンピュータ講座抽出 in Design view and hides its property sheet.
Imports Zalrovan.Mos.Core

Public Class StartupWorker2_25
    Inherits AbstractAccessStartupWorker

    Public Overrides Sub InitializeStartup()
        OpenQueryWithDesignView("コンピュータ講座抽出")
    End Sub
End Class
