' Checks that, in the design of the report named by ReportName, the text box MeanControlName
' immediately follows MeanBeforeControlName when the text boxes are ordered by Left. VerifyInner
' fails at once if the report is missing or already open. Otherwise it opens the report in design
' view, finds it in the open Reports collection and requires exactly 15 controls before ranking.
' SaveInner does nothing, and the report is always closed without saving.
Imports Microsoft.Office.Interop
Imports Zalrovan.Mos.Core

Public Class Verifier4_38_01
    Inherits AbstractAccessVerifier

    Private Const ReportName As String = "おすすめツアー一覧"
    Private Const MeanBeforeControlName As String = "コース名"
    Private Const MeanControlName As String = "出発日"

    Protected Overrides Sub SaveInner()
    End Sub

    Protected Overrides Function VerifyInner() As Boolean
        If Not Me.WorkOfficeManager.IsExistsReport(Me.ReportName) Then
            Return False
        End If
        ' A report that is already loaded makes the check fail instead of being reused.
        If Me.WorkOfficeManager.IsLoadedReport(Me.ReportName) Then
            Return False
        End If

        If Not Me.WorkOfficeManager.IsLoadedReport(Me.ReportName) Then
            Me.WorkOfficeManager.OpenReport(Me.ReportName, Access.AcView.acViewDesign)
        End If

        Try
            Dim app As Access.Application = Me.WorkOfficeManager.Application
            Dim db As Access.Dao.Database = Nothing
            Dim cp As Access.CurrentProject = Nothing
            Dim reports As Access.Reports = Nothing

            Try
                db = app.CurrentDb
                cp = app.CurrentProject
                reports = app.Reports

                Dim ret As Boolean = False

                For i As Integer = 0 To reports.Count - 1
                    Dim report As Access.Report = Nothing
                    Dim controls As Access.Controls = Nothing
                    Dim ctrl As Access.Control = Nothing

                    Try
                        report = reports.Item(i)

                        If Not Me.ReportName.Equals(report.Name) Then
                            Continue For
                        End If

                        controls = report.Controls
                        ' Any other control count leaves ret unchanged for this report, and the
                        ' Finally still releases its objects.
                        If controls.Count <> 15 Then
                            Continue For
                        End If

                        Dim headerTextPostions As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)
                        For j As Integer = 0 To controls.Count - 1
                            Access15Manager.ComObjectRelease(ctrl)
                            ctrl = controls.Item(j)
                            ' Labels and other non-text-box controls are not ranked. Left is read
                            ' late-bound through CObj because ctrl is the generic Control type.
                            If TypeOf ctrl Is Access.TextBox AndAlso Not ctrl.Name.StartsWith("テキスト") Then
                                headerTextPostions.Add(ctrl.Name, CObj(ctrl).Left)
                            End If
                        Next

                        ' List.Sort is not stable, so text boxes with equal Left values have no
                        ' guaranteed relative order.
                        Dim sortedHeaderTexts = headerTextPostions.ToList
                        sortedHeaderTexts.Sort(Function(firstPair, nextPair)
                                                   Return firstPair.Value.CompareTo(nextPair.Value)
                                               End Function)

                        ' Example: MeanBeforeControlName at index 2 and MeanControlName at index 3
                        ' gives 2 + 1 = 3, a pass. A missing MeanBeforeControlName keeps -2 and never passes.
                        Dim beforeIndex As Integer = 0
                        Dim backColorPre As Integer = -2
                        ' A missing MeanControlName leaves this at 0, which backColorPre + 1 can
                        ' never equal because backColorPre is either -2 or at least 0.
                        Dim backColorCurrent As Integer = 0
                        For Each pair In sortedHeaderTexts
                            If Me.MeanBeforeControlName.Equals(pair.Key) Then
                                backColorPre = beforeIndex
                            ElseIf Me.MeanControlName.Equals(pair.Key) Then
                                backColorCurrent = beforeIndex
                            End If
                            beforeIndex += 1
                        Next

                        ' ret is overwritten for each matching report, so the last one scanned
                        ' decides the result.
                        ret = backColorPre + 1 = backColorCurrent

                    Finally
                        Access15Manager.ComObjectRelease(ctrl)
                        ctrl = Nothing
                        Access15Manager.ComObjectRelease(controls)
                        controls = Nothing
                        Access15Manager.ComObjectRelease(report)
                        report = Nothing
                    End Try
                Next
                Return ret
            Finally
                Access15Manager.ComObjectRelease(reports)
                reports = Nothing
                Access15Manager.ComObjectRelease(cp)
                cp = Nothing
                Access15Manager.ComObjectRelease(db)
                db = Nothing
            End Try

        Finally
            If Me.WorkOfficeManager.IsLoadedReport(Me.ReportName) Then
                Me.WorkOfficeManager.CloseReport(Me.ReportName, Access.AcCloseSave.acSaveNo)
            End If
        End Try
    End Function
End Class
