' Startup opens table 講座 in Design view, property sheet hidden.
Imports Zalrovan.Mos.Core

Public Class StartupWorker2_09
    Inherits AbstractAccessStartupWorker

    Public Overrides Sub InitializeStartup()
        OpenTableWithDesignView("講座")
    End Sub
End Class
