' Opens the 顧客入力 form at startup through the inherited design-view helper, with False for both
' flags.
Imports Access = Microsoft.Office.Interop.Access
Imports nbAccess = Zalrovan.Mos.Access2013

Public Class StartupWorker3_26
    Inherits AbstractAccessStartupWorker
    Public Overrides Sub InitializeStartup()
        Me.OpenFormWithDesignView("顧客入力", False, False)
    End Sub
End Class
