' Opens form 会議室予約画面, then report 予約一覧表, both in Layout view.
Imports Zalrovan.Mos.Core

Public Class StartupWorker1_31
    Inherits AbstractAccessStartupWorker

    Public Overrides Sub InitializeStartup()
        OpenFormWithLayoutView("会議室予約画面")
        OpenReportWithLayoutView("予約一覧表")
    End Sub
End Class
