' Checks that the target report's first group level is on the expected field and sorts ascending.
' VerifyInner opens the report in design view if needed and finds it among the open reports. It
' reads GroupLevel(0), tests its ControlSource and SortOrder, and then closes the report without
' saving. References are released in nested Finally blocks: the group level first, then the
' report, then the collections.
Imports Zalrovan.Mos.Core

''' <summary>
''' 【ソート】
''' 解答　：　レポートの最初のグループレベルのControlSourceをチェックする。
'''　　　　　　そのグループレベルのSortOrderが昇順になっていることをチェックする。
''' </summary>
Public Class Verifier4_35_01
    Inherits AbstractAccessVerifier

    Private Const ReportName As String = "おすすめツアー一覧"
    Private Const MeanControlSource As String = "出発日"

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
                Dim printer As Microsoft.Office.Interop.Access.Printer = Nothing

                Try

                    report = reports.Item(i)
                    If Not ReportName.Equals(report.Name) Then
                        Continue For
                    End If

                    Dim groupLevel As Microsoft.Office.Interop.Access.GroupLevel = Nothing

                    Try
                        ' A report with no grouping makes this access throw, the same behaviour
                        ' GetGroupLevelCount relies on. The exception then leaves the method after
                        ' the Finally blocks run.
                        groupLevel = report.GroupLevel(0)
                        If Not MeanControlSource.Equals(groupLevel.ControlSource) Then
                            Continue For
                        End If

                        ' In Access, a SortOrder of True means descending, so only False, which is
                        ' ascending, passes.
                        If groupLevel.SortOrder Then
                            Continue For
                        End If

                        ' Only level 0 is inspected, so any further levels do not affect the
                        ' result.
                        result = True

                    Finally
                        Access15Manager.ComObjectRelease(groupLevel)

                    End Try

                Finally
                    Access15Manager.ComObjectRelease(printer)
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
