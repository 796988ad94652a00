' Calls the inherited OpenRelationShip helper at startup, which takes no arguments and names no
' object.
Imports Access = Microsoft.Office.Interop.Access
Imports nbAccess = Zalrovan.Mos.Access2013
Public Class StartupWorker3_12
    Inherits AbstractAccessStartupWorker
    Public Overrides Sub InitializeStartup()
        Me.OpenRelationShip()
    End Sub
End Class
