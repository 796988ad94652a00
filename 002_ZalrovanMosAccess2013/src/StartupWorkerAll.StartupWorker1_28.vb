' Opens form 会議室予約画面 in Design view and hides both panes.
Imports Zalrovan.Mos.Core

Public Class StartupWorker1_28
    Inherits AbstractAccessStartupWorker

    Public Overrides Sub InitializeStartup()
        OpenFormWithDesignView("会議室予約画面")
    End Sub
End Class
