' Checks that the ReportName report's header holds exactly four controls and that the second one
' is a label whose caption equals MeanTitleCaption. VerifyInner loads the report in design view
' when needed so it appears in Application.Reports, finds it by name, and inspects the acHeader
' section. SaveInner saves the report. The Finally block releases the COM references and closes
' the report without saving if it is still loaded.
Imports Zalrovan.Mos.Core
Imports Microsoft.Office.Interop.Access

Public Class Verifier2_37_01
    Inherits AbstractAccessVerifier

    Private Const ReportName As String = "都道府県別リスト"
    Private Const MeanTitleCaption As String = "都道府県別会員リスト"

    Protected Overrides Sub SaveInner()

        WorkOfficeManager.DoCmdSave(Microsoft.Office.Interop.Access.AcObjectType.acReport, ReportName)

    End Sub

    Protected Overrides Function VerifyInner() As Boolean

        If WorkOfficeManager.IsExistsReport(ReportName) = False Then
            ' レポートが存在しない
            Return False
        End If

        If WorkOfficeManager.IsLoadedReport(ReportName) = False Then
            ' オープンしていない場合のみ、デザインビューで開く
            WorkOfficeManager.OpenReport(ReportName, Microsoft.Office.Interop.Access.AcView.acViewDesign)
        End If

        Dim objApplication = WorkOfficeManager.Application

        Dim objDataBase As Microsoft.Office.Interop.Access.Dao.Database = Nothing
        Dim objReports As Microsoft.Office.Interop.Access.Reports = Nothing
        Dim objReport As Microsoft.Office.Interop.Access.Report = Nothing
        Dim objSectionHeader As Microsoft.Office.Interop.Access.Section = Nothing
        Dim objControls As Microsoft.Office.Interop.Access.Children = Nothing
        Dim objControl As Microsoft.Office.Interop.Access.Control = Nothing
        Dim objLabel As Microsoft.Office.Interop.Access.Label = Nothing

        Try
            objDataBase = objApplication.CurrentDb

            objReports = objApplication.Reports

            Dim isMeanReportHeader As Boolean = False
            For index = 0 To objReports.Count - 1

                Access15Manager.ComObjectRelease(objReport)
                objReport = objReports(index)

                If ReportName.Equals(objReport.Name) = False Then
                    ' レポート名が異なる場合、処理をスキップ
                    Continue For
                End If

                ' acHeader is the report header band, not the page header.
                objSectionHeader = objReport.Section(AcSection.acHeader)

                objControls = objSectionHeader.Controls

                If objControls.Count = 4 = False Then
                    Continue For
                End If

                ' Collections here are indexed from 0, as the loop above shows, so Item(1) is the
                ' second control in the header's collection order.
                objControl = objControls.Item(1)

                ' Any other control type in that position fails the report, and the cast below is
                ' never attempted.
                If TypeOf objControl Is Microsoft.Office.Interop.Access.Label = False Then
                    Continue For
                End If


                ' This implicit conversion from Control to Label succeeds only because the TypeOf
                ' test above passed.
                objLabel = objControl

                If MeanTitleCaption.Equals(objLabel.Caption) = False Then
                    Continue For
                End If

                isMeanReportHeader = True

                Exit For

            Next index

            ' Stays False when no open report has the name or when any header check fails.
            Return isMeanReportHeader

        Finally
            Access15Manager.ComObjectRelease(objLabel)
            objLabel = Nothing
            Access15Manager.ComObjectRelease(objControl)
            objControl = Nothing
            Access15Manager.ComObjectRelease(objControls)
            objControls = Nothing
            Access15Manager.ComObjectRelease(objSectionHeader)
            objSectionHeader = Nothing
            Access15Manager.ComObjectRelease(objReport)
            objReport = Nothing
            Access15Manager.ComObjectRelease(objReports)
            objReports = Nothing
            Access15Manager.ComObjectRelease(objDataBase)
            objDataBase = Nothing
            If WorkOfficeManager.IsLoadedReport(ReportName) Then
                ' オープンしていた場合のみ、クローズする
                WorkOfficeManager.CloseReport(ReportName, Microsoft.Office.Interop.Access.AcCloseSave.acSaveNo)
            End If
        End Try

    End Function

End Class
