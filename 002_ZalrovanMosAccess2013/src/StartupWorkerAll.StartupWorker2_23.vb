' Opens query コンピュータ講座抽出 in Design view, then again in normal view, so normal view is requested
' last.
Imports Zalrovan.Mos.Core

Public Class StartupWorker2_23
    Inherits AbstractAccessStartupWorker

    Public Overrides Sub InitializeStartup()
        OpenQueryWithDesignView("コンピュータ講座抽出")
        OpenQueryWithDataView("コンピュータ講座抽出")
    End Sub
End Class
