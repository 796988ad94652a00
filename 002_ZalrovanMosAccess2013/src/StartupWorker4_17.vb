' Opens the おすすめツアー抽出 query at startup through the inherited data-view helper, passing only its
' name.
Imports Access = Microsoft.Office.Interop.Access
Imports nbAccess = Zalrovan.Mos.Access2013

Public Class StartupWorker4_17
    Inherits AbstractAccessStartupWorker
    Public Overrides Sub InitializeStartup()
        Me.OpenQueryWithDataView("おすすめツアー抽出")
    End Sub
End Class
