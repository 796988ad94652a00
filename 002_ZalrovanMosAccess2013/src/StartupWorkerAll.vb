' Sets the Access application to force-disable macros in files it opens programmatically.
Imports Zalrovan.Mos.Core

Public Class StartupWorkerAll
    Inherits AbstractAccessStartupWorker

    Public Overrides Sub InitializeStartup()
        Access15Manager.Application.AutomationSecurity = Microsoft.Office.Core.MsoAutomationSecurity.msoAutomationSecurityForceDisable
    End Sub
End Class
