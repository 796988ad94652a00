' Opens the ツアー別顧客検索 form at startup through the inherited design-view helper, with False for both
' flags.
Imports Access = Microsoft.Office.Interop.Access
Imports nbAccess = Zalrovan.Mos.Access2013

Public Class StartupWorker4_30
    Inherits AbstractAccessStartupWorker
    Public Overrides Sub InitializeStartup()
        Me.OpenFormWithDesignView("ツアー別顧客検索", False, False)
    End Sub
End Class
