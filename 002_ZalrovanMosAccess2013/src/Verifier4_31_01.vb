' Checks the target report's grouping, record source, control counts and printer orientation.
' VerifyInner opens the report in design view if needed and walks the application's open reports.
' For the report with the target name it requires exactly three group levels, counted by
' GetGroupLevelCount, whose control sources match the three expected fields in order. It then
' checks the record source, a total control count that depends on Mode, exactly two controls in
' the group-level-1 header, and landscape orientation, and it stops at the first report that
' passes. The COM references are shared across iterations and released together in the Finally
' block, and the report is then closed without saving.
Imports Zalrovan.Mos.Core

''' <summary>
''' 【複数レベルのレイアウト】
''' 解答　：　レポートのグループレベル数と各グループレベルのControlSource、レコードソース、コントロール数をチェックする。
'''　　　　　　PrinterのOrientationが横になっていることをチェックする。
''' </summary>
Public Class Verifier4_31_01
    Inherits AbstractAccessVerifier

    Private Const ReportName As String = "予約一覧"
    Private Const MeanRecordSource As String = "予約一覧クエリ"
    Private Const MeanGroupLevel1 As String = "コース名"
    Private Const MeanGroupLevel2 As String = "出発日"
    Private Const MeanGroupLevel3 As String = "都道府県"

    Protected Overrides Sub SaveInner()
        ' Persists the report design; VerifyInner itself always closes the report with acSaveNo.
        WorkOfficeManager.DoCmdSave(Microsoft.Office.Interop.Access.AcObjectType.acReport, ReportName)

    End Sub

    Protected Overrides Function VerifyInner() As Boolean

        If Not WorkOfficeManager.IsExistsReport(ReportName) Then
            Return False
        Else
            If Not WorkOfficeManager.IsLoadedReport(ReportName) Then
                WorkOfficeManager.OpenReport(ReportName, Microsoft.Office.Interop.Access.AcView.acViewDesign)
            End If

        End If

        Dim app As Microsoft.Office.Interop.Access.Application = WorkOfficeManager.Application

        Dim db As Microsoft.Office.Interop.Access.Dao.Database = Nothing
        Dim reports As Microsoft.Office.Interop.Access.Reports = Nothing
        Dim report As Microsoft.Office.Interop.Access.Report = Nothing
        Dim printer As Microsoft.Office.Interop.Access.Printer = Nothing
        Dim groupLevel As Microsoft.Office.Interop.Access.GroupLevel = Nothing
        Dim controls As Microsoft.Office.Interop.Access.Controls = Nothing
        Dim control As Microsoft.Office.Interop.Access.Control = Nothing
        Dim headerSection1 As Microsoft.Office.Interop.Access.Section = Nothing
        Dim detailSection As Microsoft.Office.Interop.Access.Section = Nothing

        Try

            db = app.CurrentDb()
            reports = app.Reports

            Dim result As Boolean = False

            For i As Integer = 0 To reports.Count - 1
                ' The previous iteration's report is released before the variable is reused,
                ' because only its final value reaches the Finally block.
                Access15Manager.ComObjectRelease(report)
                report = reports.Item(i)
                If Not ReportName.Equals(report.Name) Then
                    Continue For
                End If

                ' Checked before indexing GroupLevel 0 to 2, so the three accesses below stay
                ' within the existing levels.
                If Not GetGroupLevelCount(report) = 3 Then
                    Continue For
                End If

                groupLevel = report.GroupLevel(0)
                If Not MeanGroupLevel1.Equals(groupLevel.ControlSource) Then
                    Continue For
                End If

                groupLevel = report.GroupLevel(1)
                If Not MeanGroupLevel2.Equals(groupLevel.ControlSource) Then
                    Continue For
                End If

                groupLevel = report.GroupLevel(2)
                If Not MeanGroupLevel3.Equals(groupLevel.ControlSource) Then
                    Continue For
                End If

                If Not MeanRecordSource.Equals(report.RecordSource) Then
                    Continue For
                End If

                controls = report.Controls

                ' Mode 1 demands exactly 18 controls across the whole report, Mode 2 also accepts
                ' 20, and any other Mode skips the count check.
                If Mode = 1 Then
                    If Not controls.Count = 18 Then
                        Continue For
                    End If

                ElseIf Mode = 2 Then
                    If Not (controls.Count = 20 OrElse controls.Count = 18) Then
                        Continue For
                    End If

                End If

                headerSection1 = report.Section(Microsoft.Office.Interop.Access.AcSection.acGroupLevel1Header)
                ' Only the group-level-1 header is counted here, and it must hold exactly two
                ' controls.
                If Not headerSection1.Controls.Count = 2 Then
                    Continue For
                End If

                detailSection = report.Section(Microsoft.Office.Interop.Access.AcSection.acDetail)

                printer = report.Printer()
                If Not printer.Orientation = Microsoft.Office.Interop.Access.AcPrintOrientation.acPRORLandscape Then
                    Continue For
                End If

                result = True
                ' Stops at the first report that passes every check.
                Exit For
            Next

            Return result

        Finally
            Access15Manager.ComObjectRelease(detailSection)
            Access15Manager.ComObjectRelease(headerSection1)
            Access15Manager.ComObjectRelease(control)
            Access15Manager.ComObjectRelease(controls)
            Access15Manager.ComObjectRelease(groupLevel)
            Access15Manager.ComObjectRelease(printer)
            Access15Manager.ComObjectRelease(report)
            Access15Manager.ComObjectRelease(reports)
            Access15Manager.ComObjectRelease(db)

            ' Closed with acSaveNo whether or not the checks passed, so the design-view inspection
            ' leaves no saved change.
            If WorkOfficeManager.IsLoadedReport(ReportName) Then
                WorkOfficeManager.CloseReport(ReportName, Microsoft.Office.Interop.Access.AcCloseSave.acSaveNo)
            End If
        End Try

    End Function

    ''' <summary>
    ''' Counts group levels by probing GroupLevel(0) through GroupLevel(10) until an access throws,
    ''' and each success sets the count to index + 1. With three levels, indices 0, 1 and 2 succeed,
    ''' index 3 throws, and 3 is returned. With no levels it returns 0, and the result never exceeds
    ''' 11. DebuggerStepThrough makes the debugger step over this probing.
    ''' </summary>
    <DebuggerStepThrough()>
    Private Function GetGroupLevelCount(ByVal report As Microsoft.Office.Interop.Access.Report) As Integer
        Dim reportLevelCount As Integer
        Dim reportLevel As Microsoft.Office.Interop.Access.GroupLevel = Nothing
        Dim index As Integer

        For index = 0 To 10

            Try
                reportLevel = report.GroupLevel(index)
                reportLevelCount = index + 1

            Catch ex As Exception
                'エラーの時は、その階層がないから、ループを抜ける。
                Exit For

            Finally
                ' Runs on success and on failure, so each probed level is released before the next
                ' access.
                Access15Manager.ComObjectRelease(reportLevel)

            End Try

        Next

        Return reportLevelCount

    End Function

End Class
