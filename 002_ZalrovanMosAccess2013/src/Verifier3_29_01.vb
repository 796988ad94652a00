' Checks the 区分別売上 report's design: its first two group levels, its record source, the total
' control count, the group header, the report footer total and label, detail visibility and
' landscape orientation. The report is opened in design view if not loaded and found by name in
' app.Reports. A chain of Continue For guards then tests it, so result becomes True only when
' every check passes. All COM references are declared up front and released together in the
' Finally, which then closes the report without saving. SaveInner saves the report through
' DoCmdSave.
Imports Microsoft.Office.Interop
Imports Zalrovan.Mos.Core

Public Class Verifier3_29_01
    Inherits AbstractAccessVerifier

    Private Const ReportName As String = "区分別売上"
    Private Const MeanRecordSource As String = "売上リスト"
    Private Const MeanGroupLevel1 As String = "区分"
    Private Const MeanGroupLevel2 As String = "商品名"
    Private Const MeanFooterTextBoxName As String = "AccessTotals金額"
    Private Const MeanFooterTextBoxValue As String = "=Sum([金額])"
    Private Const MeanFooterLabelCaption As String = "総計"

    Protected Overrides Sub SaveInner()
        WorkOfficeManager.DoCmdSave(Access.AcObjectType.acReport, ReportName)
    End Sub

    Protected Overrides Function VerifyInner() As Boolean

        '対象のレポートが存在しなければエラー
        If Not WorkOfficeManager.IsExistsReport(ReportName) Then Return False

        '対象レポートが開かれていなければ、開く
        If (Not WorkOfficeManager.IsLoadedReport(ReportName)) Then WorkOfficeManager.OpenReport(ReportName, Access.AcView.acViewDesign)

        Dim app As Access.Application = WorkOfficeManager.Application
        Dim db As Access.Dao.Database = Nothing

        Dim reports As Access.Reports = Nothing
        Dim report As Access.Report = Nothing
        Dim printer As Access.Printer = Nothing
        Dim groupLevel As Access.GroupLevel = Nothing
        Dim controls As Access.Controls = Nothing
        Dim control As Access.Control = Nothing
        Dim sectionHeader As Access.Section = Nothing
        Dim sectionDetail As Access.Section = Nothing
        Dim sectionFooter As Access.Section = Nothing
        Dim sectionController As Access.Children = Nothing
        Dim label As Access.Label = Nothing
        Dim textBox As Access.TextBox = Nothing

        Try
            db = app.CurrentDb
            reports = app.Reports

            Dim result As Boolean = False

            For index As Integer = 0 To reports.Count - 1

                Access15Manager.ComObjectRelease(report)
                ' report is reused per iteration, so the previous reference goes to
                ' ComObjectRelease before the next one is taken.
                report = reports(index)

                If Not ReportName.Equals(report.Name) Then

                    Continue For

                End If

                'グループレベルを取得
                groupLevel = report.GroupLevel(0)
                ' GroupLevel(0) is the first group level and GroupLevel(1) the second. Order matters, so
                ' the same two fields swapped fail.
                If Not MeanGroupLevel1.Equals(groupLevel.ControlSource) Then Continue For


                ' The second group level is read through the same variable and must be grouped on
                ' 商品名.
                groupLevel = report.GroupLevel(1)
                If Not MeanGroupLevel2.Equals(groupLevel.ControlSource) Then Continue For

                ' The record source is compared only after the group levels pass, with ordinal
                ' equality, so a name differing in any character fails.
                If Not MeanRecordSource.Equals(report.RecordSource) Then Continue For

                controls = report.Controls

                'テスト環境が環境、模範（実施の説明内容）でコントロール数が異なる。
                If Me.Mode = TestMode.Mean Then
                    ' In Mean mode exactly 25 controls are required, while any other mode accepts
                    ' 24 or 25, so a report with 26 controls fails in both.
                    If controls.Count <> 25 Then
                        Continue For
                    End If

                Else
                    If controls.Count <> 24 AndAlso controls.Count <> 25 Then
                        Continue For
                    End If
                End If

                'グループレベル1ヘッダーのコントロール
                sectionHeader = report.Section(Access.AcSection.acGroupLevel1Header)

                ' The group level 1 header must hold exactly one control; that control's type and
                ' content are not checked.
                If sectionHeader.Controls.Count <> 1 Then
                    Continue For
                End If

                'レポートフッターのコントロール
                sectionFooter = report.Section(Access.AcSection.acFooter)

                sectionController = sectionFooter.Controls

                ' The footer checks depend on control order: index 0 must be the total text box
                ' and index 1 the label, so the same two controls in the opposite order fail.
                If sectionController.Count <> 2 Then
                    Continue For
                End If
                If Not TypeOf (sectionController(1)) Is Access.Label Then
                    Continue For
                End If

                label = sectionController(1)
                If Not MeanFooterLabelCaption.Equals(label.Caption) Then
                    Continue For
                End If
                If Not TypeOf (sectionController(0)) Is Access.TextBox Then
                    Continue For
                End If

                textBox = sectionController(0)
                If Not MeanFooterTextBoxName.Equals(textBox.Name) Then
                    Continue For
                End If

                ' Both the name AccessTotals金額 and the source =Sum([金額]) must match exactly; for
                ' example, =Sum( [金額] ) with extra spaces fails.
                If Not MeanFooterTextBoxValue.Equals(textBox.ControlSource) Then
                    Continue For
                End If

                sectionDetail = report.Section(Access.AcSection.acDetail)

                ' A hidden detail section fails even when every earlier check passed.
                If Not sectionDetail.Visible Then Continue For

                printer = report.Printer

                If Not Access.AcPrintOrientation.acPRORLandscape = printer.Orientation Then
                    Continue For
                End If

                ' Reached only after every guard above; Exit For then stops the search, and the
                ' Finally releases the references the last iteration took.
                result = True

                Exit For
            Next

            Return result

        Finally

            ' Child objects such as the text box, label and sections are released before the
            ' report and the Reports collection they came from. CloseReport runs last, so the
            ' report is closed without saving even after an exception.
            Access15Manager.ComObjectRelease(textBox)
            textBox = Nothing

            Access15Manager.ComObjectRelease(label)
            label = Nothing

            Access15Manager.ComObjectRelease(sectionController)
            sectionController = Nothing

            Access15Manager.ComObjectRelease(sectionFooter)
            sectionFooter = Nothing

            Access15Manager.ComObjectRelease(sectionHeader)
            sectionHeader = Nothing

            Access15Manager.ComObjectRelease(sectionDetail)
            sectionDetail = Nothing

            Access15Manager.ComObjectRelease(control)
            control = Nothing

            Access15Manager.ComObjectRelease(controls)
            controls = Nothing

            Access15Manager.ComObjectRelease(groupLevel)
            groupLevel = Nothing

            Access15Manager.ComObjectRelease(printer)
            printer = Nothing

            Access15Manager.ComObjectRelease(report)
            report = Nothing

            Access15Manager.ComObjectRelease(reports)
            reports = Nothing

            Access15Manager.ComObjectRelease(db)
            db = Nothing

            WorkOfficeManager.CloseReport(ReportName, Access.AcCloseSave.acSaveNo)
        End Try

    End Function


End Class
