' Opens report 都道府県別リスト in Layout view with no control selected.
Imports Zalrovan.Mos.Core

Public Class StartupWorker2_37
    Inherits AbstractAccessStartupWorker

    Public Overrides Sub InitializeStartup()
        OpenReportWithLayoutView("都道府県別リスト")
    End Sub
End Class
