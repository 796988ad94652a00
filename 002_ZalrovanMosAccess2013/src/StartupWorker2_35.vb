' Opens the 都道府県別リスト report at startup through the inherited layout-view helper, passing an empty
' second argument.
Imports Access = Microsoft.Office.Interop.Access
Imports nbAccess = Zalrovan.Mos.Access2013

Public Class StartupWorker2_35
    Inherits AbstractAccessStartupWorker
    Public Overrides Sub InitializeStartup()
        Me.OpenReportWithLayoutView("都道府県別リスト", "")
    End Sub
End Class
