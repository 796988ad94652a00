' Opens form 会議室予約画面 in Layout, then report 予約一覧表 in Design view.
Imports Zalrovan.Mos.Core

Public Class StartupWorker1_35
    Inherits AbstractAccessStartupWorker

    Public Overrides Sub InitializeStartup()
        OpenFormWithLayoutView("会議室予約画面")
        OpenReportWithDesignView("予約一覧表")
    End Sub
End Class
