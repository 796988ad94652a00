' Opens the 顧客 table at startup through the inherited data-view helper, passing only its name.
Imports Access = Microsoft.Office.Interop.Access
Imports nbAccess = Zalrovan.Mos.Access2013

Public Class StartupWorker3_07
    Inherits AbstractAccessStartupWorker
    Public Overrides Sub InitializeStartup()
        Me.OpenTableWithDataView("顧客")
    End Sub
End Class
