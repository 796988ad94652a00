' Opens table 社員 in normal view with the default acEdit mode.
Imports Zalrovan.Mos.Core

Public Class StartupWorker1_16
    Inherits AbstractAccessStartupWorker

    Public Overrides Sub InitializeStartup()
        OpenTableWithDataView("社員")
    End Sub
End Class
