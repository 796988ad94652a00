' Opens the ツアー table at startup through the inherited data-view helper, passing only its name.
Imports Access = Microsoft.Office.Interop.Access
Imports nbAccess = Zalrovan.Mos.Access2013

Public Class StartupWorker4_10
    Inherits AbstractAccessStartupWorker
    Public Overrides Sub InitializeStartup()
        Me.OpenTableWithDataView("ツアー")
    End Sub
End Class
