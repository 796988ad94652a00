' Startup opens the database's Relationships window through the base helper.
Imports Zalrovan.Mos.Core

Public Class StartupWorker1_03
    Inherits AbstractAccessStartupWorker

    Public Overrides Sub InitializeStartup()
        OpenRelationShip()
    End Sub

End Class
