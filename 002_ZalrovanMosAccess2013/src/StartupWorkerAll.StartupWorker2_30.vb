' Opens form 講座入力 in Layout view; no navigation button is focused.
Imports Zalrovan.Mos.Core

Public Class StartupWorker2_30
    Inherits AbstractAccessStartupWorker

    Public Overrides Sub InitializeStartup()
        OpenFormWithLayoutView("講座入力")
    End Sub
End Class
