' Checks the report named by ReportName in design view. The text boxes in MeanTextBoxNames must
' use both MeanForeColor and MeanBackColor, no other text box or label may use MeanForeColor, and
' IgnoreTextBoxNames are not judged. VerifyInner walks the report's Controls once, counts the
' qualifying text boxes and compares that count with the list size. The outer Finally releases
' whatever is left before the report is closed unsaved.
Imports Microsoft.Office.Interop
Imports Zalrovan.Mos.Core

Public Class Verifier4_37_01
    Inherits AbstractAccessVerifier

    Private Const ReportName As String = "おすすめツアー一覧"
    Private Const MeanForeColor As Integer = 255
    Private Const MeanBackColor As Integer = 10092543

    ''' <summary>
    ''' Text boxes that must match both colors; its Count is the target value for meanControlCount.
    ''' </summary>
    Private Shared MeanTextBoxNames As List(Of String) = New List(Of String)({"コースID", "コース名"})

    ''' <summary>
    ''' Names skipped entirely, so their colors never affect the result.
    ''' </summary>
    Private Shared IgnoreTextBoxNames As List(Of String) = New List(Of String)({"単価"})

    Protected Overrides Sub SaveInner()
        Me.WorkOfficeManager.DoCmdSave(Access.AcObjectType.acReport, Me.ReportName)
    End Sub

    Protected Overrides Function VerifyInner() As Boolean
        If Not Me.WorkOfficeManager.IsExistsReport(Me.ReportName) Then
            Return False
        End If

        If Not Me.WorkOfficeManager.IsLoadedReport(Me.ReportName) Then
            Me.WorkOfficeManager.OpenReport(Me.ReportName, Access.AcView.acViewDesign)
        End If

        Try
            Dim app As Access.Application = Me.WorkOfficeManager.Application

            Dim reports As Access.Reports = Nothing
            Dim report As Access.Report = Nothing
            Dim controls As Access.Controls = Nothing
            Dim ctrl As Access.Control = Nothing
            Dim ctrlText As Access.TextBox = Nothing
            Dim ctrlLabel As Access.Label = Nothing

            'TextBox が対象色であること
            'TextBox の背景色は対象色外であること
            'Label が対象色外であること

            Try
                reports = app.Reports
                Dim ret As Boolean = False

                For i As Integer = 0 To reports.Count - 1
                    report = reports.Item(i)

                    If Not Me.ReportName.Equals(report.Name) Then
                        Access15Manager.ComObjectRelease(report)
                        report = Nothing
                        Continue For
                    End If

                    controls = report.Controls
                    Dim meanControlCount = 0
                    For j As Integer = 0 To controls.Count - 1
                        ' Releases the control from the previous pass before reassigning it; on
                        ' the first pass ctrl is Nothing. The typed aliases are only cleared
                        ' because they refer to the same object.
                        Access15Manager.ComObjectRelease(ctrl)
                        ctrlText = Nothing
                        ctrlLabel = Nothing
                        ctrl = controls.Item(j)

                        If TypeOf ctrl Is Access.Label Then
                            ctrlLabel = CType(ctrl, Access.Label)
                            ' A label in MeanForeColor fails the whole check at once, and the
                            ' Finally blocks still release objects and close the report.
                            If Me.MeanForeColor = ctrlLabel.ForeColor Then
                                Return False
                            End If
                        End If

                        If TypeOf ctrl Is Access.TextBox Then
                            ctrlText = CType(ctrl, Access.TextBox)

                            If IgnoreTextBoxNames.Contains(ctrlText.Name) Then
                                Continue For
                            End If

                            If MeanTextBoxNames.Contains(ctrlText.Name) Then
                                ' A listed text box with the wrong fore or back color is just not
                                ' counted, which later leaves the count short.
                                If Me.MeanForeColor <> ctrlText.ForeColor Then
                                    Continue For
                                End If
                                If Me.MeanBackColor <> ctrlText.BackColor Then
                                    Continue For
                                End If
                                meanControlCount += 1

                            Else
                                ' Any other text box in MeanForeColor sets the count to -1 and
                                ' stops the scan, so the comparison below cannot pass.
                                If Me.MeanForeColor = ctrlText.ForeColor Then
                                    meanControlCount = -1
                                    Exit For
                                End If
                            End If

                        Else
                        End If
                    Next
                    ' Example: if コースID and コース名 both carry both colors and no other control uses
                    ' the fore color, the count is 2 = 2 and the result is True. If only one of
                    ' them matches, 1 ≠ 2 and the result is False.
                    ret = (meanControlCount = Me.MeanTextBoxNames.Count)

                    ' Only the first report with the matching name is examined.
                    Exit For
                Next
                Return ret
            Finally
                Access15Manager.ComObjectRelease(ctrlLabel)
                ctrlLabel = Nothing
                Access15Manager.ComObjectRelease(ctrlText)
                ctrlText = Nothing
                Access15Manager.ComObjectRelease(ctrl)
                ctrl = Nothing
                Access15Manager.ComObjectRelease(controls)
                controls = Nothing
                Access15Manager.ComObjectRelease(report)
                report = Nothing
                Access15Manager.ComObjectRelease(reports)
                reports = Nothing
            End Try
        Finally
            If Me.WorkOfficeManager.IsLoadedReport(Me.ReportName) Then
                Me.WorkOfficeManager.CloseReport(Me.ReportName, Access.AcCloseSave.acSaveNo)
            End If
        End Try
    End Function
End Class
