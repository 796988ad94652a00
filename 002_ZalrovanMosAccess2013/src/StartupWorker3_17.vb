' Opens the 受注リスト query at startup through the inherited design-view helper, passing False as its
' flag.
Imports Access = Microsoft.Office.Interop.Access
Imports nbAccess = Zalrovan.Mos.Access2013

Public Class StartupWorker3_17
    Inherits AbstractAccessStartupWorker
    Public Overrides Sub InitializeStartup()
        Me.OpenQueryWithDesignView("受注リスト", False)
    End Sub
End Class
