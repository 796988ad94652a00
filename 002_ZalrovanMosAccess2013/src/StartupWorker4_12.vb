' Opens the 予約 table at startup through the inherited design-view helper, passing False as its
' flag.
Imports Access = Microsoft.Office.Interop.Access
Imports nbAccess = Zalrovan.Mos.Access2013

Public Class StartupWorker4_12
    Inherits AbstractAccessStartupWorker
    Public Overrides Sub InitializeStartup()
        Me.OpenTableWithDesignView("予約", False)
    End Sub
End Class
