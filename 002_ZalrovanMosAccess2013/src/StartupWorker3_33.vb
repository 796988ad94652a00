' Opens the 売上管理ナビ form at startup through the layout-view helper, passing 顧客一覧 as the second
' argument.
Imports Access = Microsoft.Office.Interop.Access
Imports nbAccess = Zalrovan.Mos.Access2013

Public Class StartupWorker3_33
    Inherits AbstractAccessStartupWorker
    Public Overrides Sub InitializeStartup()
        Me.OpenFormWithLayoutView("売上管理ナビ", "顧客一覧")
    End Sub
End Class
