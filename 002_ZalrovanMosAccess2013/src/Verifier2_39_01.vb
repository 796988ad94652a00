' Checks border and background settings of text boxes in the ReportName report in two separate
' passes. VerifyInnerMistake requires every text box in the first group header and in the report
' footer to have BorderStyle 1. VerifyInner requires the detail-section text boxes to match the
' style given in its summary. Both passes fail when the report is already open. Otherwise they
' open it in design view, locate it in Application.Reports by name, and close it without saving in
' Finally. SaveInner is empty.
Imports Zalrovan.Mos.Core
Imports Microsoft.Office.Interop.Access

Public Class Verifier2_39_01
    Inherits AbstractAccessVerifier

    Private Const ReportName As String = "都道府県別リスト"
    Private Const SectionName As String = "詳細"
    ''' <summary>
    ''' Compared directly with BackColor and BorderColor, so these values must be in the integer
    ''' form Access returns for those properties.
    ''' </summary>
    Private Const MeanBackColor As Integer = 15921906
    Private Const MeanBorderColor As Integer = 10921638

    Protected Overrides ReadOnly Property IsNeedMistakeCheckAtReal() As Boolean
        Get
            Return True
        End Get
    End Property

    Protected Overrides Sub SaveInner()


    End Sub

    Protected Overrides Function VerifyInnerMistake() As Boolean

        If WorkOfficeManager.IsExistsReport(ReportName) = False Then
            ' レポートが存在しない
            Return False
        End If

        ' An open report fails the check instead of being reused, so its current view and unsaved
        ' edits cannot affect the result. This return happens before the Try, so no cleanup is
        ' needed.
        If WorkOfficeManager.IsLoadedReport(ReportName) Then
            ' オープン中の場合、判定処理を行わない
            Return False
        End If

        ' Opened unconditionally because the guard above has established that the report is
        ' closed.
        WorkOfficeManager.OpenReport(ReportName, Microsoft.Office.Interop.Access.AcView.acViewDesign)

        Dim objApplication = WorkOfficeManager.Application

        Dim objReports As Microsoft.Office.Interop.Access.Reports = Nothing
        Dim objReport As Microsoft.Office.Interop.Access.Report = Nothing
        Dim objSection As Microsoft.Office.Interop.Access.Section = Nothing
        Dim objControls As Microsoft.Office.Interop.Access.Children = Nothing
        Dim objControl As Microsoft.Office.Interop.Access.Control = Nothing

        Try
            objReports = objApplication.Reports

            Dim isMeanBorderStyle As Boolean = False


            For i As Integer = 0 To objReports.Count - 1

                Access15Manager.ComObjectRelease(objReport)
                objReport = objReports(i)

                If ReportName.Equals(objReport.Name) = False Then
                    ' レポート名が異なる場合、処理をスキップ
                    Continue For
                End If

                ' Only these two sections are scanned. Text boxes in the detail section are
                ' checked by VerifyInner instead.
                For Each objSectionIndex As Integer In New List(Of Integer) From {
                    CInt(Microsoft.Office.Interop.Access.AcSection.acGroupLevel1Header),
                    CInt(Microsoft.Office.Interop.Access.AcSection.acFooter)
                }

                    objSection = objReport.Section(objSectionIndex)
                    objControls = objSection.Controls

                    For j = 0 To objControls.Count - 1
                        Access15Manager.ComObjectRelease(objControl)
                        objControl = objControls.Item(j)

                        ' Controls that are not text boxes are ignored. A single text box with a
                        ' BorderStyle other than 1 fails the whole check at once.
                        If TypeOf objControl Is Microsoft.Office.Interop.Access.TextBox Then
                            If Not objControl.BorderStyle = 1 Then
                                Return False
                            End If
                        End If
                    Next

                Next

            Next
            ' Also reached when no open report has the name or when both sections hold no text
            ' boxes, so an empty scan passes.
            Return True
        Finally
            Access15Manager.ComObjectRelease(objControl)
            objControl = Nothing
            Access15Manager.ComObjectRelease(objControls)
            objControls = Nothing
            Access15Manager.ComObjectRelease(objSection)
            objSection = Nothing
            Access15Manager.ComObjectRelease(objReport)
            objReport = Nothing
            Access15Manager.ComObjectRelease(objReports)
            objReports = Nothing
            If WorkOfficeManager.IsLoadedReport(ReportName) Then
                ' オープンしていた場合のみ、クローズする
                WorkOfficeManager.CloseReport(ReportName, Microsoft.Office.Interop.Access.AcCloseSave.acSaveNo)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Passes when every text box in the detail section has BorderStyle 0, BackStyle 1,
    ''' MeanBackColor, BorderWidth 0 and MeanBorderColor. A detail section with no text boxes fails.
    ''' </summary>
    Protected Overrides Function VerifyInner() As Boolean

        If WorkOfficeManager.IsExistsReport(ReportName) = False Then
            ' レポートが存在しない
            Return False
        End If

        ' Same guard as in VerifyInnerMistake: the report must be closed before the check starts.
        If WorkOfficeManager.IsLoadedReport(ReportName) Then
            ' オープン中の場合、判定処理を行わない
            Return False
        End If

        WorkOfficeManager.OpenReport(ReportName, Microsoft.Office.Interop.Access.AcView.acViewDesign)

        Dim objApplication = WorkOfficeManager.Application

        Dim objReports As Microsoft.Office.Interop.Access.Reports = Nothing
        Dim objReport As Microsoft.Office.Interop.Access.Report = Nothing
        Dim objSection As Microsoft.Office.Interop.Access.Section = Nothing
        Dim objControls As Microsoft.Office.Interop.Access.Children = Nothing
        Dim objControl As Microsoft.Office.Interop.Access.Control = Nothing

        Try
            objReports = objApplication.Reports

            Dim isMeanBackColor As Boolean = False

            For index = 0 To objReports.Count - 1

                Access15Manager.ComObjectRelease(objReport)
                objReport = objReports(index)

                If ReportName.Equals(objReport.Name) = False Then
                    ' レポート名が異なる場合、処理をスキップ
                    Continue For
                End If

                ' The detail section must also carry the name held in SectionName. If it does not,
                ' the report is skipped and the result stays False.
                objSection = objReport.Section(AcSection.acDetail)

                If SectionName.Equals(objSection.Name) = False Then
                    ' セクション名が異なる場合、処理をスキップ
                    Continue For
                End If

                objControls = objSection.Controls

                Dim targetControlCount = 0
                Dim backColorControlCount = 0

                For i = 0 To objControls.Count - 1

                    Access15Manager.ComObjectRelease(objControl)
                    objControl = objControls.Item(i)

                    If TypeOf objControl Is Microsoft.Office.Interop.Access.TextBox = False Then
                        Continue For
                    End If

                    ' Each text box is counted before its properties are tested. Leaving at the
                    ' first failing property therefore leaves backColorControlCount below
                    ' targetControlCount.
                    targetControlCount += 1

                    ' Exit For leaves only this control loop. The report loop then computes the
                    ' result and exits as well.
                    If Not objControl.BorderStyle = 0 Then
                        Exit For
                    End If

                    If Not objControl.BackStyle = 1 Then
                        Exit For
                    End If

                    If Not objControl.BackColor = MeanBackColor Then
                        Exit For
                    End If

                    If Not objControl.BorderWidth = 0 Then
                        Exit For
                    End If

                    If Not objControl.BorderColor = MeanBorderColor Then
                        Exit For
                    End If

                    backColorControlCount += 1

                Next i

                ' For example, if the third of five text boxes has BackStyle 0, the loop stops
                ' with targetControlCount 3 and backColorControlCount 2, giving False. Five
                ' matching text boxes give 5 and 5, giving True.
                isMeanBackColor = targetControlCount > 0 AndAlso targetControlCount = backColorControlCount

                ' Only the first report with the matching name is judged, even when its checks
                ' fail.
                Exit For

            Next index

            Return isMeanBackColor

        Finally
            Access15Manager.ComObjectRelease(objControl)
            objControl = Nothing
            Access15Manager.ComObjectRelease(objControls)
            objControls = Nothing
            Access15Manager.ComObjectRelease(objSection)
            objSection = Nothing
            Access15Manager.ComObjectRelease(objReport)
            objReport = Nothing
            Access15Manager.ComObjectRelease(objReports)
            objReports = Nothing
            If WorkOfficeManager.IsLoadedReport(ReportName) Then
                ' オープンしていた場合のみ、クローズする
                WorkOfficeManager.CloseReport(ReportName, Microsoft.Office.Interop.Access.AcCloseSave.acSaveNo)
            End If
        End Try

    End Function

End Class
