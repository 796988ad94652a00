' Checks that the report named by ReportName is grouped first on MeanGroupLevel0 and then on
' MeanGroupLevel1, both ascending. It must also use MeanRecordSource as its record source and have
' a control layout that depends on Mode. VerifyInner returns False at once if the report does not
' exist; otherwise it opens the report in design view, scans the open reports, and returns True
' for the first one that passes every test. GetGroupLevel turns a missing grouping level into
' Nothing, so each level can be tested with a null check. The Finally block releases the held COM
' references and closes the report without saving.
Imports System.Runtime.InteropServices.Marshal
Imports Access = Microsoft.Office.Interop.Access
Imports Microsoft.Office.Interop.Access.Dao
Imports Zalrovan.Mos.Core
Imports Zalrovan.Mos.Core.Access15Manager

Public Class Verifier1_31_01
    Inherits AbstractAccessVerifier

    Private Const ReportName As String = "予約一覧表"
    Private Const MeanRecordSource As String = "予約明細"
    Private Const MeanGroupLevel0 As String = "会議室NO"
    Private Const MeanGroupLevel1 As String = "使用日"

    Protected Overrides Sub SaveInner()
        WorkOfficeManager.DoCmdSave(Access.AcObjectType.acReport, ReportName)
    End Sub

    Protected Overrides Function VerifyInner() As Boolean
        If Not WorkOfficeManager.IsExistsReport(ReportName) Then
            Return False
        End If

        If Not WorkOfficeManager.IsLoadedReport(ReportName) Then
            WorkOfficeManager.OpenReport(ReportName, Access.AcView.acViewDesign)
        End If

        Dim app As Access.Application = WorkOfficeManager.Application
        Dim db As Database = Nothing
        Dim reports As Access.Reports = Nothing
        Dim report As Access.Report = Nothing
        Dim printer As Access.Printer = Nothing
        Dim gl0 As Access.GroupLevel = Nothing
        Dim gl1 As Access.GroupLevel = Nothing
        Dim gl2 As Access.GroupLevel = Nothing
        Dim controls As Access.Controls = Nothing
        Dim ctrl As Access.Control = Nothing
        Dim section As Access.Section = Nothing

        Try
            db = app.CurrentDb
            reports = app.Reports

            Dim result As Boolean = False
            For i As Integer = 0 To reports.Count - 1
                ComObjectRelease(report)
                report = reports.Item(i)
                If Not ReportName.Equals(report.Name) Then
                    Continue For

                ElseIf Not MeanRecordSource.Equals(report.RecordSource) Then
                    Continue For

                Else
                    ' Each grouping level is fetched only after the report's name and record
                    ' source have matched, so a report that fails early never touches its levels.
                    gl0 = GetGroupLevel(report, 0)
                End If

                ' In Access, SortOrder is False for ascending, so a True (descending) value
                ' rejects the report; gl0 is tested for Nothing first because OrElse
                ' short-circuits.
                If gl0 Is Nothing OrElse Not MeanGroupLevel0.Equals(gl0.ControlSource) OrElse gl0.SortOrder Then
                    Continue For

                Else
                    gl1 = GetGroupLevel(report, 1)
                End If

                If gl1 Is Nothing OrElse Not MeanGroupLevel1.Equals(gl1.ControlSource) OrElse gl1.SortOrder Then
                    Continue For
                End If

                If Mode = TestMode.Step1 Then
                    ' Step1 の場合、GroupLevel 2 は存在しない
                    gl2 = GetGroupLevel(report, 2)
                    ' Outside Step1, any further grouping levels are accepted without a check.
                    If gl2 IsNot Nothing Then
                        Continue For
                    End If
                End If

                controls = report.Controls
                ' Step1 needs exactly 25 controls, and every other mode needs 23 to 25.
                If Mode = TestMode.Step1 AndAlso controls.Count <> 25 Then
                    Continue For

                ElseIf Mode <> TestMode.Step1 AndAlso (23 > controls.Count OrElse controls.Count > 25) Then
                    Continue For
                End If

                section = report.Section(Access.AcSection.acGroupLevel1Header)
                ' The acGroupLevel1Header section must contain exactly four controls in every
                ' mode.
                If section.Controls.Count <> 4 Then
                    Continue For
                End If

                ' The orientation is checked only in Step1.
                If Mode = TestMode.Step1 Then
                    ' 帳票の印刷は縦
                    printer = report.Printer
                    If printer.Orientation <> Access.AcPrintOrientation.acPRORPortrait Then
                        Continue For
                    End If
                End If

                result = True
                Exit For
            Next

            Return result

        Finally
            ComObjectRelease(section)
            ComObjectRelease(ctrl)
            ComObjectRelease(controls)
            ComObjectRelease(gl0)
            ComObjectRelease(gl1)
            ComObjectRelease(gl2)
            ComObjectRelease(printer)
            ComObjectRelease(report)
            ComObjectRelease(reports)
            ComObjectRelease(db)

            If WorkOfficeManager.IsLoadedReport(ReportName) Then
                WorkOfficeManager.CloseReport(ReportName, Access.AcCloseSave.acSaveNo)
            End If
        End Try
    End Function

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Function GetGroupLevel(ByVal report As Access.Report, ByVal index As Integer) As Access.GroupLevel
        Dim gl As Access.GroupLevel = Nothing
        Try
            gl = report.GroupLevel(index)
            Return gl
        Catch ex As Exception
            ComObjectRelease(gl)
        End Try

        Return Nothing
    End Function

End Class
