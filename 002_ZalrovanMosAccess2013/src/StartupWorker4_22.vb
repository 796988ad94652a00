' Opens the ツアー別顧客抽出 query at startup through the inherited data-view helper, passing only its
' name.
Imports Access = Microsoft.Office.Interop.Access
Imports nbAccess = Zalrovan.Mos.Access2013

Public Class StartupWorker4_22
    Inherits AbstractAccessStartupWorker
    Public Overrides Sub InitializeStartup()
        Me.OpenQueryWithDataView("ツアー別顧客抽出")
    End Sub
End Class
