' Opens the 予約一覧 report through the design-view helper, then runs the built-in FilePrintPreview
' command via CommandBars.ExecuteMso on the now active report.
Imports Access = Microsoft.Office.Interop.Access
Imports nbAccess = Zalrovan.Mos.Access2013

Public Class StartupWorker4_32
    Inherits AbstractAccessStartupWorker
    Public Overrides Sub InitializeStartup()
        Me.OpenReportWithDesignView("予約一覧", False)
        Me.Access15Manager.Application.CommandBars.ExecuteMso("FilePrintPreview")
    End Sub
End Class
