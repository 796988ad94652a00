' Opens the 区分別顧客数 query at startup through the inherited data-view helper, passing only its name.
Imports Access = Microsoft.Office.Interop.Access
Imports nbAccess = Zalrovan.Mos.Access2013

Public Class StartupWorker3_14
    Inherits AbstractAccessStartupWorker
    Public Overrides Sub InitializeStartup()
        Me.OpenQueryWithDataView("区分別顧客数")
    End Sub
End Class
