' Checks that the report named by ReportName has the expected design: the MeanRecordSource record
' source, a grouping-level count and a total control count that depend on Mode, and exactly four
' controls in its detail section. VerifyInner opens the report in design view when needed. It then
' scans the open reports for one that meets every test and returns True at the first match.
' GetGroupLevelCount supplies the grouping count. The Finally block releases the COM references it
' holds and closes the report without saving.
Imports System.Runtime.InteropServices.Marshal
Imports Access = Microsoft.Office.Interop.Access
Imports Microsoft.Office.Interop.Access.Dao
Imports Zalrovan.Mos.Core
Imports Zalrovan.Mos.Core.Access15Manager

Public Class Verifier1_30_01
    Inherits AbstractAccessVerifier

    Private Const ReportName As String = "予約一覧表"
    Private Const MeanRecordSource As String = "予約明細"

    Protected Overrides Sub SaveInner()
        WorkOfficeManager.DoCmdSave(Access.AcObjectType.acReport, ReportName)
    End Sub

    Protected Overrides Function VerifyInner() As Boolean
        If Not WorkOfficeManager.IsLoadedReport(ReportName) Then
            WorkOfficeManager.OpenReport(ReportName, Access.AcView.acViewDesign)
        End If

        Dim app As Access.Application = WorkOfficeManager.Application
        Dim db As Database = Nothing
        Dim reports As Access.Reports = Nothing
        Dim report As Access.Report = Nothing
        Dim gl As Access.GroupLevel = Nothing
        Dim controls As Access.Controls = Nothing
        Dim section As Access.Section = Nothing
        Dim printer As Access.Printer = Nothing

        Try
            db = app.CurrentDb
            reports = app.Reports

            Dim result As Boolean = False
            ' Access's Reports collection lists only open reports, which is why the report is
            ' opened in design view beforehand; any failed test skips to the next entry.
            For i As Integer = 0 To reports.Count - 1
                ComObjectRelease(report)
                report = Nothing
                report = reports.Item(i)
                If Not ReportName.Equals(report.Name) Then
                    Continue For

                ElseIf Mode = TestMode.Step1 AndAlso GetGroupLevelCount(report) <> 0 Then
                    Continue For

                ElseIf Mode <> TestMode.Step1 AndAlso (0 > GetGroupLevelCount(report) OrElse GetGroupLevelCount(report) > 3) Then
                    Continue For

                ElseIf Not MeanRecordSource.Equals(report.RecordSource) Then
                    Continue For

                Else
                    controls = report.Controls
                End If

                ' Step1 needs exactly 17 controls on the whole report and Step2 needs 17 to 23;
                ' any other mode skips the count test.
                If Mode = TestMode.Step1 AndAlso controls.Count <> 17 Then
                    Continue For
                ElseIf Mode = TestMode.Step2 AndAlso (17 > controls.Count OrElse controls.Count > 23) Then
                    Continue For
                End If

                ' Detail部分に4個のコントロールをもつ
                section = report.Section(Access.AcSection.acDetail)
                If section.Controls.Count <> 4 Then
                    Continue For
                End If

                result = True
                Exit For
            Next

            Return result

        Finally
            ComObjectRelease(printer)
            ComObjectRelease(section)
            ComObjectRelease(controls)
            ComObjectRelease(gl)
            ComObjectRelease(report)
            ComObjectRelease(reports)
            ComObjectRelease(db)

            If WorkOfficeManager.IsLoadedReport(ReportName) Then
                WorkOfficeManager.CloseReport(ReportName, Access.AcCloseSave.acSaveNo)
            End If
        End Try
    End Function

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Function GetGroupLevelCount(ByVal report As Access.Report) As Integer
        Dim count As Integer = 0
        Dim gl As Access.GroupLevel = Nothing
        For i As Integer = 0 To 10
            Try
                gl = report.GroupLevel(i)
                count = i + 1
            Catch ex As Exception
                Exit For
            Finally
                ComObjectRelease(gl)
            End Try
        Next

        Return count
    End Function

End Class
