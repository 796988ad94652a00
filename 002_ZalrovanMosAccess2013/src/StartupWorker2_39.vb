' Opens 都道府県別リスト at startup, first through the design-view helper with False, then through the
' layout-view helper with an empty string.
Imports Access = Microsoft.Office.Interop.Access
Imports nbAccess = Zalrovan.Mos.Access2013

Public Class StartupWorker2_39
    Inherits AbstractAccessStartupWorker
    Public Overrides Sub InitializeStartup()
        Me.OpenReportWithDesignView("都道府県別リスト", False)
        Me.OpenReportWithLayoutView("都道府県別リスト", "")
    End Sub
End Class
