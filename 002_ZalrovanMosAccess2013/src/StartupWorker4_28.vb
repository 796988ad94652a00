' Opens the ツアー別顧客検索 form at startup through the layout-view helper, passing the form name and no
' second argument.
Imports Access = Microsoft.Office.Interop.Access
Imports nbAccess = Zalrovan.Mos.Access2013

Public Class StartupWorker4_28
    Inherits AbstractAccessStartupWorker
    Public Overrides Sub InitializeStartup()
        Me.OpenFormWithLayoutView("ツアー別顧客検索")
    End Sub
End Class
