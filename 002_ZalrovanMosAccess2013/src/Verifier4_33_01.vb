' Checks the border formatting of one named text box on the target report. In a separate pass it
' checks that the other labels and text boxes keep their border colors. VerifyInnerMistake walks
' every control of the report except the target and fails as soon as a label or text box has an
' unexpected border color. VerifyInner looks only in section 9 for the control named by
' ControlName and requires its border color, back color, border style, border width and special
' effect to match. Both methods open the report in design view if needed, release COM references
' in nested Finally blocks, and close the report without saving.
Imports Zalrovan.Mos.Core

''' <summary>
''' 【複数レベルのレイアウト】
''' 解答　：　対象コントロール以外のラベル・テキストボックスの罫線色が変更されていないことをチェックする。
'''　　　　　　対象コントロールの罫線色、背景色、罫線スタイル、罫線の太さ、特殊効果をチェックする。
''' </summary>
Public Class Verifier4_33_01
    Inherits AbstractAccessVerifier

    Private Const ReportName As String = "予約一覧"
    Private Const ControlName As String = "都道府県"
    Private Const MeanBorderColor As Integer = 255

    ''' <summary>
    ''' Fixed to True here, alongside the VerifyInnerMistake override below.
    ''' </summary>
    Protected Overrides ReadOnly Property IsNeedMistakeCheckAtReal As Boolean
        Get

            Return True

        End Get
    End Property

    Protected Overrides Sub SaveInner()
        WorkOfficeManager.DoCmdSave(Microsoft.Office.Interop.Access.AcObjectType.acReport, ReportName)

    End Sub

    ''' <summary>
    ''' Returns False at the first label whose BorderColor is not 8355711 or the first text box
    ''' whose BorderColor is not 10921638. Other control types and the control named ControlName are
    ''' ignored. The first report with the target name decides the result, so a second match is
    ''' never reached, and with no such report False is returned.
    ''' </summary>
    Protected Overrides Function VerifyInnerMistake() As Boolean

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


                    Dim controls As Microsoft.Office.Interop.Access.Controls = Nothing
                    Dim control As Microsoft.Office.Interop.Access.Control = Nothing
                    Dim label As Microsoft.Office.Interop.Access.Label = Nothing
                    Dim textBox As Microsoft.Office.Interop.Access.TextBox = Nothing

                    Try

                        controls = report.Controls
                        For j As Integer = 0 To controls.Count - 1
                            ' The previous control is released before the variable is reassigned,
                            ' and the last one is released in the Finally below.
                            Access15Manager.ComObjectRelease(control)
                            control = controls.Item(j)
                            ' The target control is skipped here because VerifyInner checks its
                            ' border separately.
                            If ControlName.Equals(control.Name) Then
                                Continue For
                            End If

                            If TypeOf control Is Microsoft.Office.Interop.Access.Label Then

                                label = CType(control, Microsoft.Office.Interop.Access.Label)
                                ' Labels and text boxes have different expected border colors, and
                                ' a deviation in either ends the whole check with False rather
                                ' than moving to the next report.
                                If Not label.BorderColor = 8355711 Then
                                    Return False
                                End If

                            ElseIf TypeOf control Is Microsoft.Office.Interop.Access.TextBox Then

                                textBox = CType(control, Microsoft.Office.Interop.Access.TextBox)
                                If Not textBox.BorderColor = 10921638 Then
                                    Return False
                                End If

                            End If

                        Next

                        ' Reached only when no label or text box deviated, so an empty control
                        ' collection also passes.
                        Return True

                    Finally
                        Access15Manager.ComObjectRelease(textBox)
                        Access15Manager.ComObjectRelease(label)
                        Access15Manager.ComObjectRelease(control)
                        Access15Manager.ComObjectRelease(controls)

                    End Try

                Finally
                    Access15Manager.ComObjectRelease(report)

                End Try

            Next

            Return result

        Finally
            Access15Manager.ComObjectRelease(reports)
            Access15Manager.ComObjectRelease(project)
            Access15Manager.ComObjectRelease(db)

            If WorkOfficeManager.IsLoadedReport(ReportName) Then
                WorkOfficeManager.CloseReport(ReportName, Microsoft.Office.Interop.Access.AcCloseSave.acSaveNo)
            End If
        End Try

    End Function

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
                Dim section As Microsoft.Office.Interop.Access.Section = Nothing

                Try

                    report = reports.Item(i)
                    If Not ReportName.Equals(report.Name) Then
                        Continue For
                    End If

                    ' Only controls of section 9 are searched, so a control with the target name
                    ' elsewhere in the report is never examined.
                    section = report.Section(9)
                    Dim controls As Microsoft.Office.Interop.Access.Children = Nothing
                    Dim control As Microsoft.Office.Interop.Access.Control = Nothing

                    Try
                        controls = section.Controls
                        For j As Integer = 0 To controls.Count - 1
                            Access15Manager.ComObjectRelease(control)
                            control = controls(j)
                            If Not ControlName.Equals(control.Name) Then
                                Continue For
                            End If

                            Dim textBox As Microsoft.Office.Interop.Access.TextBox = Nothing

                            Try

                                ' The matching control is assumed to be a text box. A control of
                                ' another kind makes this cast throw, and the exception leaves the
                                ' method after every Finally block has run.
                                textBox = CType(control, Microsoft.Office.Interop.Access.TextBox)
                                ' Each failed property moves on to the next control, so result
                                ' stays False unless some control with this name passes all five
                                ' checks.
                                If Not MeanBorderColor = textBox.BorderColor Then
                                    Continue For
                                End If

                                If Not textBox.BackColor = 16777215 Then
                                    Continue For
                                End If

                                If Not textBox.BorderStyle = 1 Then
                                    Continue For
                                End If

                                If Not textBox.BorderWidth = 0 Then
                                    Continue For
                                End If

                                If Not textBox.SpecialEffect = 0 Then
                                    Continue For
                                End If

                                ' result is never reset, so one passing control in any matching
                                ' report is enough.
                                result = True
                            Finally
                                Access15Manager.ComObjectRelease(textBox)
                            End Try

                        Next

                    Finally
                        Access15Manager.ComObjectRelease(control)
                        Access15Manager.ComObjectRelease(controls)

                    End Try

                Finally
                    Access15Manager.ComObjectRelease(section)
                    Access15Manager.ComObjectRelease(report)

                End Try

            Next

            Return result

        Finally
            Access15Manager.ComObjectRelease(reports)
            Access15Manager.ComObjectRelease(project)
            Access15Manager.ComObjectRelease(db)

            ' Closed with acSaveNo in every outcome.
            If WorkOfficeManager.IsLoadedReport(ReportName) Then
                WorkOfficeManager.CloseReport(ReportName, Microsoft.Office.Interop.Access.AcCloseSave.acSaveNo)
            End If
        End Try

    End Function

End Class
