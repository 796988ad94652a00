' Opens the おすすめツアー一覧 report at startup through the layout-view helper, passing 出発日 as the second
' argument.
Imports Access = Microsoft.Office.Interop.Access
Imports nbAccess = Zalrovan.Mos.Access2013

Public Class StartupWorker4_36
    Inherits AbstractAccessStartupWorker
    Public Overrides Sub InitializeStartup()
        Me.OpenReportWithLayoutView("おすすめツアー一覧", "出発日")
    End Sub
End Class
