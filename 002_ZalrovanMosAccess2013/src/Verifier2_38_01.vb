' Checks the font colours in the ReportName report. Exactly two controls, a label captioned
' MeanLabelCaption and a text box named MeanTextBoxName, must use MeanForeColor. Every other label
' and text box must match a colour fixed for its section. The two read-only properties build those
' per-section maps on first use and keep them for the life of the instance. VerifyInner loads the
' report in design view when needed, finds it by name, and walks all its controls once, failing at
' the first wrong colour. SaveInner saves the report.
Imports Zalrovan.Mos.Core
Imports Microsoft.Office.Interop.Access

Public Class Verifier2_38_01
    Inherits AbstractAccessVerifier

    Private Const ReportName As String = "都道府県別リスト"
    ''' <summary>
    ''' ForeColor is compared as a plain integer, so this value and those in the maps below must use
    ''' the same encoding Access returns.
    ''' </summary>
    Private Const MeanForeColor As Integer = 255
    Private Const MeanLabelCaption As String = "都道府県"
    Private Const MeanTextBoxName As String = "都道府県見出し"

    ''' <summary>
    ''' Maps each section to the expected colour of its uncounted labels. An uncounted label in any
    ''' section not listed makes the lookup below throw KeyNotFoundException.
    ''' </summary>
    Private _MeanOtherLabelForeColors As Dictionary(Of AcSection, Integer)
    Private ReadOnly Property MeanOtherLabelForeColors As Dictionary(Of AcSection, Integer)
        Get
            If _MeanOtherLabelForeColors Is Nothing Then
                _MeanOtherLabelForeColors = New Dictionary(Of AcSection, Integer)
                _MeanOtherLabelForeColors.Add(AcSection.acDetail, 9724180)
                _MeanOtherLabelForeColors.Add(AcSection.acHeader, 9724180)
                _MeanOtherLabelForeColors.Add(AcSection.acPageHeader, 8355711)
            End If
            Return _MeanOtherLabelForeColors
        End Get
    End Property

    ''' <summary>
    ''' Same rule for text boxes. The acGroupLevel1Header entry reuses MeanForeColor, so any other
    ''' text box in that header must also use the target colour.
    ''' </summary>
    Private _MeanOtherTextBoxForeColors As Dictionary(Of AcSection, Integer)
    Private ReadOnly Property MeanOtherTextBoxForeColors As Dictionary(Of AcSection, Integer)
        Get
            If _MeanOtherTextBoxForeColors Is Nothing Then
                _MeanOtherTextBoxForeColors = New Dictionary(Of AcSection, Integer)
                _MeanOtherTextBoxForeColors.Add(AcSection.acDetail, 4210752)
                _MeanOtherTextBoxForeColors.Add(AcSection.acHeader, 9724180)
                _MeanOtherTextBoxForeColors.Add(AcSection.acFooter, 4210752)
                _MeanOtherTextBoxForeColors.Add(AcSection.acPageFooter, 4210752)
                _MeanOtherTextBoxForeColors.Add(AcSection.acGroupLevel1Header, MeanForeColor)
            End If
            Return _MeanOtherTextBoxForeColors
        End Get
    End Property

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

        Dim objReports As Microsoft.Office.Interop.Access.Reports = Nothing
        Dim objReport As Microsoft.Office.Interop.Access.Report = Nothing
        Dim objControls As Microsoft.Office.Interop.Access.Controls = Nothing
        Dim objControl As Microsoft.Office.Interop.Access.Control = Nothing
        Dim objLabel As Microsoft.Office.Interop.Access.Label = Nothing
        Dim objTextBox As Microsoft.Office.Interop.Access.TextBox = Nothing

        Try
            objReports = objApplication.Reports

            Dim isMeanColor As Boolean = False

            For index = 0 To objReports.Count - 1

                Access15Manager.ComObjectRelease(objReport)
                objReport = objReports(index)

                If ReportName.Equals(objReport.Name) = False Then
                    ' レポート名が異なる場合、処理をスキップ
                    Continue For
                End If


                ' Report.Controls spans every section, so controls from headers, the detail
                ' section and footers are all checked in this one pass.
                objControls = objReport.Controls

                Dim controlCount = 0
                For j = 0 To objControls.Count - 1

                    Access15Manager.ComObjectRelease(objControl)
                    objControl = objControls.Item(j)

                    If TypeOf objControl Is Microsoft.Office.Interop.Access.Label Then

                        objLabel = objControl

                        ' A label counts only when both its caption and its colour match. A label
                        ' with the right caption but another colour falls through to its section's
                        ' map entry.
                        If MeanLabelCaption.Equals(objLabel.Caption) = True AndAlso MeanForeColor = objLabel.ForeColor Then
                            ' 該当のラベルの条件に合う場合、数量をカウントアップ
                            controlCount += 1
                            ' Continue For here advances the inner loop to the next control, not
                            ' to the next report.
                            Continue For
                        Else
                            ' A section missing from the map throws KeyNotFoundException, which
                            ' leaves through the Finally block instead of returning False.
                            If MeanOtherLabelForeColors(objLabel.Section) = objLabel.ForeColor = False Then
                                Return False
                            End If
                        End If

                    ElseIf TypeOf objControl Is Microsoft.Office.Interop.Access.TextBox Then

                        objTextBox = objControl

                        If MeanTextBoxName.Equals(objTextBox.Name) = True _
                                AndAlso MeanForeColor = objTextBox.ForeColor Then
                            ' 該当のテキストボックスの条件に合う場合、数量をカウントアップ
                            controlCount += 1
                            Continue For
                        Else
                            If MeanOtherTextBoxForeColors(objTextBox.Section) = objTextBox.ForeColor = False Then
                                Return False
                            End If
                        End If

                    Else

                    End If


                Next j

                ' For example, one matching label plus one matching text box gives 2 and passes.
                ' Two matching labels with no matching text box also give 2.
                isMeanColor = controlCount = 2

                ' Only the first report with the matching name is examined. The result stays False
                ' when no such report is open.
                Exit For

            Next index

            Return isMeanColor

        Finally
            Access15Manager.ComObjectRelease(objTextBox)
            objTextBox = Nothing
            Access15Manager.ComObjectRelease(objLabel)
            objLabel = Nothing
            Access15Manager.ComObjectRelease(objControl)
            objControl = Nothing
            Access15Manager.ComObjectRelease(objControls)
            objControls = Nothing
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
