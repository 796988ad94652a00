' Checks that the ReportName report is bound to MeanRecordSource and is grouped first on
' MeanGroupLevel, then on MeanOrderBy in descending order, with no third grouping level and with
' fixed control counts. VerifyInner loads the report in design view when needed so that it appears
' in Application.Reports. It then scans that collection for the report by name and runs the checks
' in order, moving to the next entry at the first mismatch. SaveInner saves the same report
' through DoCmdSave. The Finally block releases the COM references and closes the report without
' saving if it is still loaded.
Imports Zalrovan.Mos.Core
Imports Microsoft.Office.Interop.Access

Public Class Verifier2_36_01
    Inherits AbstractAccessVerifier

    Private Const ReportName As String = "都道府県別リスト"
    Private Const MeanRecordSource As String = "会員名簿"
    Private Const MeanGroupLevel As String = "都道府県"
    Private Const MeanOrderBy As String = "入会日"

    Protected Overrides Sub SaveInner()

        WorkOfficeManager.DoCmdSave(Microsoft.Office.Interop.Access.AcObjectType.acReport, ReportName)

    End Sub

    Protected Overrides Function VerifyInner() As Boolean

        ' A missing report fails at once, before anything is opened, so the Finally cleanup below
        ' does not run in this case.
        If WorkOfficeManager.IsExistsReport(ReportName) = False Then
            ' レポートが存在しない
            Return False
        End If

        ' Application.Reports lists only open reports, so the report must be loaded for the scan
        ' below to find it. A report that is already open is reused in its current view.
        If WorkOfficeManager.IsLoadedReport(ReportName) = False Then
            ' オープンしていない場合のみ、デザインビューで開く
            WorkOfficeManager.OpenReport(ReportName, Microsoft.Office.Interop.Access.AcView.acViewDesign)
        End If

        Dim objApplication = WorkOfficeManager.Application

        Dim objDataBase As Microsoft.Office.Interop.Access.Dao.Database = Nothing
        Dim objReports As Microsoft.Office.Interop.Access.Reports = Nothing
        Dim objReport As Microsoft.Office.Interop.Access.Report = Nothing
        Dim objPrinter As Microsoft.Office.Interop.Access.Printer = Nothing
        Dim objGroupLevel1 As Microsoft.Office.Interop.Access.GroupLevel = Nothing
        Dim objGroupLevel2 As Microsoft.Office.Interop.Access.GroupLevel = Nothing
        Dim objGroupLevel3 As Microsoft.Office.Interop.Access.GroupLevel = Nothing
        Dim objControls As Microsoft.Office.Interop.Access.Controls = Nothing
        Dim objControl As Microsoft.Office.Interop.Access.Control = Nothing
        Dim objSectionGroupLevel1Header As Microsoft.Office.Interop.Access.Section = Nothing

        Try
            objDataBase = objApplication.CurrentDb

            objReports = objApplication.Reports


            Dim isMeanGroupLevel As Boolean = False
            For index = 0 To objReports.Count - 1

                ' Releases the object from the previous pass before reassigning, so each visited
                ' entry holds one reference at a time.
                Access15Manager.ComObjectRelease(objReport)
                objReport = objReports(index)

                If ReportName.Equals(objReport.Name) = False Then
                    ' レポート名が異なる場合、処理をスキップ
                    Continue For
                End If


                If MeanRecordSource.Equals(objReport.RecordSource) = False Then
                    ' レコードソースが異なる場合、処理をスキップ
                    Continue For
                End If

                ' GetGroupLevel returns Nothing instead of throwing when no grouping exists at
                ' that index. A report with no grouping therefore fails here instead of raising an
                ' error.
                objGroupLevel1 = GetGroupLevel(objReport, 0)
                If objGroupLevel1 Is Nothing = True Then
                    ' グループレベル1が設定されていない場合、処理をスキップ
                    Continue For
                End If
                If MeanGroupLevel.Equals(objGroupLevel1.ControlSource) = False Then
                    ' コントロールソースが異なる場合、処理をスキップ
                    Continue For
                End If

                objGroupLevel2 = GetGroupLevel(objReport, 1)
                If objGroupLevel2 Is Nothing OrElse MeanOrderBy.Equals(objGroupLevel2.ControlSource) = False Then
                    ' コントロールソースが異なる場合、処理をスキップ
                    Continue For
                End If
                ' In Access, SortOrder True means descending, so only a descending second level
                ' passes. The Boolean value is boxed and compared through Equals.
                If True.Equals(objGroupLevel2.SortOrder) = False Then
                    ' 降順を考慮する
                    ' ※昇順を指定している可能性があり
                    Continue For
                End If

                ' The design must have exactly two grouping levels, so any grouping at index 2
                ' makes this report fail.
                objGroupLevel3 = GetGroupLevel(objReport, 2)
                If objGroupLevel3 Is Nothing = False Then
                    ' グループレベル3が設定されている場合、処理をスキップ
                    Continue For
                End If


                objControls = objReport.Controls

                ' In either mode the report must hold exactly 33 controls, counted across all of
                ' its sections.
                If Mode = TestMode.REAL Then
                    If objControls.Count = 33 = False Then
                        Continue For
                    End If
                Else
                    If objControls.Count = 33 = False Then
                        Continue For
                    End If
                End If

                ' This is the header band of the first grouping level, and it must contain exactly
                ' 7 controls.
                objSectionGroupLevel1Header = objReport.Section(AcSection.acGroupLevel1Header)

                If objSectionGroupLevel1Header.Controls.Count = 7 = False Then
                    Continue For
                End If

                ' Only the first report that passes every check sets the flag. If none does, the
                ' loop ends with it still False.
                isMeanGroupLevel = True

                Exit For

            Next index

            Return isMeanGroupLevel

        Finally
            ' Runs after the Return as well as after an exception, so the references are released
            ' however the scan ends.
            Access15Manager.ComObjectRelease(objSectionGroupLevel1Header)
            objSectionGroupLevel1Header = Nothing
            Access15Manager.ComObjectRelease(objControl)
            objControl = Nothing
            Access15Manager.ComObjectRelease(objControls)
            objControls = Nothing
            Access15Manager.ComObjectRelease(objGroupLevel1)
            objGroupLevel1 = Nothing
            Access15Manager.ComObjectRelease(objGroupLevel2)
            objGroupLevel2 = Nothing
            Access15Manager.ComObjectRelease(objGroupLevel3)
            objGroupLevel3 = Nothing
            Access15Manager.ComObjectRelease(objPrinter)
            objPrinter = Nothing
            Access15Manager.ComObjectRelease(objReport)
            objReport = Nothing
            Access15Manager.ComObjectRelease(objReports)
            objReports = Nothing
            Access15Manager.ComObjectRelease(objDataBase)
            objDataBase = Nothing
            ' Closing with acSaveNo keeps the design-view visit from persisting anything. A report
            ' the user already had open is closed here too.
            If WorkOfficeManager.IsLoadedReport(ReportName) Then
                ' オープンしていた場合のみ、クローズする
                WorkOfficeManager.CloseReport(ReportName, Microsoft.Office.Interop.Access.AcCloseSave.acSaveNo)
            End If
        End Try

    End Function

    ''' <summary>
    ''' Report.GroupLevel raises an error when no grouping exists at the index. The Catch turns any
    ''' such exception into a Nothing return, so callers can test for absence with Is Nothing.
    ''' </summary>
    <DebuggerStepThrough>
    Private Function GetGroupLevel(report As Microsoft.Office.Interop.Access.Report, index As Integer) As Microsoft.Office.Interop.Access.GroupLevel

        Dim objGroupLevel As Microsoft.Office.Interop.Access.GroupLevel = Nothing

        Try
            objGroupLevel = report.GroupLevel(index)
            Return objGroupLevel
        Catch ex As Exception
            Access15Manager.ComObjectRelease(objGroupLevel)
            objGroupLevel = Nothing
        End Try

        Return Nothing

    End Function

End Class
