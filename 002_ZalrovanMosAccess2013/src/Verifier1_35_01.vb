' Checks that the report named by ReportName, which must be recorded as open, is set to print
' landscape on a B5 paper size. VerifyInner returns False unless LastStatus lists the report as
' open. It then closes the report without saving and reopens it in design view, so the saved
' design is what gets read. The paper size is matched by raw kind against the paper sizes offered
' through System.Drawing's printer settings. SaveInner does nothing.
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices.Marshal
Imports Access = Microsoft.Office.Interop.Access
Imports Microsoft.Office.Interop.Access.Dao
Imports Zalrovan.Mos.Core
Imports Zalrovan.Mos.Core.Access15Manager

Public Class Verifier1_35_01
    Inherits AbstractAccessVerifier

    Private Const ReportName As String = "予約一覧表"

    Protected Overrides Sub SaveInner()
    End Sub

    Protected Overrides Function VerifyInner() As Boolean
        If Not WorkOfficeManager.LastStatus.OpenedReportNames.Contains(ReportName) Then
            Return False
        End If

        WorkOfficeManager.CloseReport(ReportName, Access.AcCloseSave.acSaveNo)
        WorkOfficeManager.OpenReport(ReportName, Access.AcView.acViewDesign)

        Dim app As Access.Application = WorkOfficeManager.Application
        Dim db As Database = Nothing
        Dim reports As Access.Reports = Nothing
        Dim report As Access.Report = Nothing
        Dim printer As Access.Printer = Nothing

        Try
            db = app.CurrentDb
            reports = app.Reports

            Dim result As Boolean = False
            For i As Integer = 0 To reports.Count - 1
                ComObjectRelease(report)
                report = reports.Item(i)
                If Not ReportName.Equals(report.Name) Then
                    Continue For

                Else
                    printer = report.Printer
                End If

                ' 印刷の向き
                If printer.Orientation <> Access.AcPrintOrientation.acPRORLandscape Then
                    Continue For
                End If

                ' PrinterSettings of a new PrintDocument describe the default printer. A report is
                ' therefore rejected if that printer offers no paper with RawKind equal to
                ' paperKind, or if the matching paper's name lacks "B5".
                Dim paperKind As Integer = CInt(printer.PaperSize)
                Using pdoc As PrintDocument = New PrintDocument()
                    For Each item As PaperSize In pdoc.PrinterSettings.PaperSizes
                        If item.RawKind = paperKind Then
                            If item.PaperName.Contains("B5") Then
                                result = True
                                Exit For
                            End If
                        End If
                    Next
                End Using

                If result Then
                    Exit For
                End If
            Next

            Return result

        Finally
            ComObjectRelease(printer)
            ComObjectRelease(report)
            ComObjectRelease(reports)
            ComObjectRelease(db)

            If WorkOfficeManager.IsLoadedReport(ReportName) Then
                WorkOfficeManager.CloseReport(ReportName, Access.AcCloseSave.acSaveNo)
            End If
        End Try
    End Function

End Class
