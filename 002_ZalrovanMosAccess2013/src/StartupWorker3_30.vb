' Opens the 区分別売上 report through the design-view helper, then runs the built-in FilePrintPreview
' command via CommandBars.ExecuteMso, which acts on the active object, so the report must open
' first.
Imports Access = Microsoft.Office.Interop.Access
Imports nbAccess = Zalrovan.Mos.Access2013

Public Class StartupWorker3_30
    Inherits AbstractAccessStartupWorker
    Public Overrides Sub InitializeStartup()
        Me.OpenReportWithDesignView("区分別売上", False)
        Me.Access15Manager.Application.CommandBars.ExecuteMso("FilePrintPreview")
    End Sub
End Class
