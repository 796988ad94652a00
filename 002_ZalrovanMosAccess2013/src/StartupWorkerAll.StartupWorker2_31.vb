' Opens form 講座入力 in Design view, property sheet and field list hidden.
Imports Zalrovan.Mos.Core

Public Class StartupWorker2_31
    Inherits AbstractAccessStartupWorker

    Public Overrides Sub InitializeStartup()
        OpenFormWithDesignView("講座入力")
    End Sub
End Class
