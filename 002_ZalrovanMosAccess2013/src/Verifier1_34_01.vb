' Checks the report header of the report named by ReportName: it must contain the label
' Auto_Header0 and the image Auto_Logo0, and no text box. VerifyInner opens the report in design
' view if needed, finds it in the open reports, and walks the header's controls counting matches.
' The Finally block releases the COM references and closes the report without saving.
Imports System.Runtime.InteropServices.Marshal
Imports Access = Microsoft.Office.Interop.Access
Imports Microsoft.Office.Interop.Access.Dao
Imports Zalrovan.Mos.Core
Imports Zalrovan.Mos.Core.Access15Manager

Public Class Verifier1_34_01
    Inherits AbstractAccessVerifier

    Private Const ReportName As String = "予約一覧表"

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
        Dim section As Access.Section = Nothing
        Dim children As Access.Children = Nothing
        Dim ctrl As Access.Control = Nothing
        Dim txt As Access.TextBox = Nothing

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
                    ' acHeader is the report header, not a page header or a group header.
                    section = report.Section(Access.AcSection.acHeader)
                    children = section.Controls
                End If

                Dim textCnt As Integer = 0, labelCnt As Integer = 0
                For j As Integer = 0 To children.Count - 1
                    ComObjectRelease(ctrl)
                    ctrl = children.Item(j)
                    ' Finding a text box ends the scan at once, since any text box fails the check
                    ' whatever the other controls are.
                    If TypeOf ctrl Is Access.TextBox Then
                        textCnt += 1
                        Exit For

                    ElseIf TypeOf ctrl Is Access.Label AndAlso "Auto_Header0".Equals(ctrl.Name) Then
                        labelCnt += 1

                    ElseIf TypeOf ctrl Is Access.Image AndAlso "Auto_Logo0".Equals(ctrl.Name) Then
                        labelCnt += 1

                    End If
                Next

                If labelCnt <> 2 Then
                    ' Exit For here leaves the report loop, so the result stays False.
                    Exit For
                End If

                ' The report passes only when both named controls were found and no text box
                ' appeared.
                result = (textCnt = 0)
                If result Then
                    Exit For
                End If
            Next

            Return result

        Finally
            ComObjectRelease(txt)
            ComObjectRelease(ctrl)
            ComObjectRelease(children)
            ComObjectRelease(section)
            ComObjectRelease(report)
            ComObjectRelease(reports)
            ComObjectRelease(db)

            If WorkOfficeManager.IsLoadedReport(ReportName) Then
                WorkOfficeManager.CloseReport(ReportName, Access.AcCloseSave.acSaveNo)
            End If
        End Try
    End Function

End Class
