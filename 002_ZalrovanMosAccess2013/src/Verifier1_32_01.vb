' Checks that the report named by ReportName has exactly three grouping levels in order:
' MeanGroupLevel0, then MeanGroupLevel1, then MeanOrderBy sorted ascending. It must also use the
' MeanRecordSource record source, have a Mode-dependent control count and have a four-control
' acGroupLevel1Header section. VerifyInner returns False if the report does not exist, opens it in
' design view when it is not loaded, and scans the open reports, returning True for the first one
' that passes every test. Each grouping level is fetched through GetGroupLevel only after the
' previous one matched, and GetGroupLevel yields Nothing for a missing level. The Finally block
' releases the held COM references and closes the report without saving.
Imports System.Runtime.InteropServices.Marshal
Imports Access = Microsoft.Office.Interop.Access
Imports Microsoft.Office.Interop.Access.Dao
Imports Zalrovan.Mos.Core
Imports Zalrovan.Mos.Core.Access15Manager

Public Class Verifier1_32_01
    Inherits AbstractAccessVerifier

    Private Const ReportName As String = "予約一覧表"
    Private Const MeanRecordSource As String = "予約明細"
    Private Const MeanGroupLevel0 As String = "会議室NO"
    Private Const MeanGroupLevel1 As String = "使用日"
    Private Const MeanOrderBy As String = "予約日"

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
        Dim gl3 As Access.GroupLevel = Nothing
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
                    gl0 = GetGroupLevel(report, 0)
                End If

                ' The sort order of the first two levels is not checked here; only their control
                ' sources must match.
                If gl0 Is Nothing OrElse Not MeanGroupLevel0.Equals(gl0.ControlSource) Then
                    Continue For

                Else
                    gl1 = GetGroupLevel(report, 1)
                End If

                If gl1 Is Nothing OrElse Not MeanGroupLevel1.Equals(gl1.ControlSource) Then
                    Continue For

                Else
                    gl2 = GetGroupLevel(report, 2)
                End If

                ' False.Equals(gl2.SortOrder) passes only when SortOrder is False, which is
                ' Access's value for ascending.
                If gl2 Is Nothing OrElse Not MeanOrderBy.Equals(gl2.ControlSource) OrElse Not False.Equals(gl2.SortOrder) Then
                    ' 昇順に並べる
                    Continue For

                Else
                    gl3 = GetGroupLevel(report, 3)
                End If

                ' A fourth grouping level (index 3) rejects the report, so exactly three levels
                ' are required in every mode.
                If gl3 IsNot Nothing Then
                    Continue For
                Else
                    controls = report.Controls
                End If

                ' Step1 needs exactly 25 controls, and every other mode needs 23 to 25.
                If Mode = TestMode.Step1 AndAlso controls.Count <> 25 Then
                    Continue For
                ElseIf Mode <> TestMode.Step1 AndAlso (23 > controls.Count OrElse controls.Count > 25) Then
                    Continue For
                End If

                ' Every mode also requires exactly four controls in the acGroupLevel1Header
                ' section.
                section = report.Section(Access.AcSection.acGroupLevel1Header)
                If section.Controls.Count <> 4 Then
                    Continue For
                End If

                ' Only Step1 checks the printer orientation.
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
            ComObjectRelease(gl3)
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
