' Opens the 都道府県別リスト report at startup through the inherited layout-view helper, with an empty
' string as the second argument.
Imports Access = Microsoft.Office.Interop.Access
Imports nbAccess = Zalrovan.Mos.Access2013

Public Class StartupWorker2_38
    Inherits AbstractAccessStartupWorker
    Public Overrides Sub InitializeStartup()
        Me.OpenReportWithLayoutView("都道府県別リスト", "")
    End Sub
End Class
