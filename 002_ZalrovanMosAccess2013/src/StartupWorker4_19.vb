' Opens the ツアー予約リスト query at startup through the inherited data-view helper, passing only its
' name.
Imports Access = Microsoft.Office.Interop.Access
Imports nbAccess = Zalrovan.Mos.Access2013

Public Class StartupWorker4_19
    Inherits AbstractAccessStartupWorker
    Public Overrides Sub InitializeStartup()
        Me.OpenQueryWithDataView("ツアー予約リスト")
    End Sub
End Class
