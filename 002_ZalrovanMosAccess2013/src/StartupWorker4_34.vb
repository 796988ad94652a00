' Opens the 予約一覧 report at startup through the inherited design-view helper, passing False as its
' flag.
Imports Access = Microsoft.Office.Interop.Access
Imports nbAccess = Zalrovan.Mos.Access2013

Public Class StartupWorker4_34
    Inherits AbstractAccessStartupWorker
    Public Overrides Sub InitializeStartup()
        Me.OpenReportWithDesignView("予約一覧", False)
    End Sub
End Class
