' Opens table 申込 in Design view and hides its property sheet.
Imports Zalrovan.Mos.Core

Public Class StartupWorker2_15
    Inherits AbstractAccessStartupWorker

    Public Overrides Sub InitializeStartup()
        OpenTableWithDesignView("申込")
    End Sub
End Class
