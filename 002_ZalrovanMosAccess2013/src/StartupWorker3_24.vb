' Opens the 顧客入力 form at startup through the inherited form-view helper, passing only its name.
Imports Access = Microsoft.Office.Interop.Access
Imports nbAccess = Zalrovan.Mos.Access2013

Public Class StartupWorker3_24
    Inherits AbstractAccessStartupWorker
    Public Overrides Sub InitializeStartup()
        Me.OpenFormWithFormView("顧客入力")
    End Sub
End Class
