' Opens the ツアー予約リスト query at startup through the inherited design-view helper, passing False as
' its flag.
Imports Access = Microsoft.Office.Interop.Access
Imports nbAccess = Zalrovan.Mos.Access2013

Public Class StartupWorker4_20
    Inherits AbstractAccessStartupWorker
    Public Overrides Sub InitializeStartup()
        Me.OpenQueryWithDesignView("ツアー予約リスト", False)
    End Sub
End Class
