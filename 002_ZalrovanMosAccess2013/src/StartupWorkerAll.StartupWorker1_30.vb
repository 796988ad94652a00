' Startup opens form 会議室予約画面 in Layout view, no sub-form selected.
Imports Zalrovan.Mos.Core

Public Class StartupWorker1_30
    Inherits AbstractAccessStartupWorker

    Public Overrides Sub InitializeStartup()
        OpenFormWithLayoutView("会議室予約画面")
    End Sub
End Class
