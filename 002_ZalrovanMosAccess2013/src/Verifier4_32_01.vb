' Checks that the target report's group-level-2 header has the expected back color and alternate
' back color. VerifyInner opens the report in design view if needed and scans the open reports for
' the target name. It compares both color values exactly and then closes the report without
' saving. Each report reference is released per iteration, and the collection-level objects are
' released in the outer Finally.
Imports Zalrovan.Mos.Core

''' <summary>
''' 【複数レベルのレイアウト】
''' 解答　：　レポートのグループレベル2ヘッダーセクションの交互の背景色/背景色をチェックする。
''' </summary>
Public Class Verifier4_32_01
    Inherits AbstractAccessVerifier

    Private Const ReportName As String = "予約一覧"
    ''' <summary>
    ''' Colors are compared as whole Integer values, so any difference fails the check.
    ''' </summary>
    Private Const MeanBackColor As Integer = 15849925
    Private Const MeanAlternateBackColor As Integer = 16777215

    Protected Overrides Sub SaveInner()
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
        Dim project As Microsoft.Office.Interop.Access.CurrentProject = Nothing
        Dim reports As Microsoft.Office.Interop.Access.Reports = Nothing

        Try

            db = app.CurrentDb()
            project = app.CurrentProject
            reports = app.Reports

            Dim result As Boolean = False

            For i As Integer = 0 To reports.Count - 1
                Dim report As Microsoft.Office.Interop.Access.Report = Nothing

                Try

                    report = reports.Item(i)
                    If Not ReportName.Equals(report.Name) Then
                        Continue For
                    End If

                    ' The section is fetched again for each property, and both values must equal
                    ' their constants exactly.
                    If Not report.Section(Microsoft.Office.Interop.Access.AcSection.acGroupLevel2Header).AlternateBackColor = MeanAlternateBackColor Then
                        Continue For
                    End If

                    If Not report.Section(Microsoft.Office.Interop.Access.AcSection.acGroupLevel2Header).BackColor = MeanBackColor Then
                        Continue For
                    End If

                    ' result stays True once set, since the loop has no exit and no reset.
                    result = True
                Finally
                    Access15Manager.ComObjectRelease(report)

                End Try

            Next

            Return result

        Finally
            Access15Manager.ComObjectRelease(reports)
            Access15Manager.ComObjectRelease(project)
            Access15Manager.ComObjectRelease(db)

            ' Closed with acSaveNo in every outcome, so the design-view visit leaves no saved
            ' change.
            If WorkOfficeManager.IsLoadedReport(ReportName) Then
                WorkOfficeManager.CloseReport(ReportName, Microsoft.Office.Interop.Access.AcCloseSave.acSaveNo)
            End If
        End Try

    End Function

End Class
