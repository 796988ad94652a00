' Opens the 区分別顧客数 query at startup through the inherited design-view helper, passing False as its
' flag.
Imports Access = Microsoft.Office.Interop.Access
Imports nbAccess = Zalrovan.Mos.Access2013

Public Class StartupWorker3_15
    Inherits AbstractAccessStartupWorker
    Public Overrides Sub InitializeStartup()
        Me.OpenQueryWithDesignView("区分別顧客数", False)
    End Sub
End Class
