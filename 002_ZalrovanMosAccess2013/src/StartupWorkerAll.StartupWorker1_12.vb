' Opens table 会議室予約 in Design view and hides its property sheet.
Imports Zalrovan.Mos.Core

Public Class StartupWorker1_12
    Inherits AbstractAccessStartupWorker

    Public Overrides Sub InitializeStartup()
        OpenTableWithDesignView("会議室予約")
    End Sub
End Class
