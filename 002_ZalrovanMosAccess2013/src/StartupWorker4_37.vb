' Opens the おすすめツアー一覧 report at startup through the inherited layout-view helper, with an empty
' second argument.
Imports Access = Microsoft.Office.Interop.Access
Imports nbAccess = Zalrovan.Mos.Access2013

Public Class StartupWorker4_37
    Inherits AbstractAccessStartupWorker
    Public Overrides Sub InitializeStartup()
        Me.OpenReportWithLayoutView("おすすめツアー一覧", "")
    End Sub
End Class
