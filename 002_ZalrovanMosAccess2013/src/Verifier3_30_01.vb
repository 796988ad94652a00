' Checks the page footer of the 区分別売上 report: it must hold exactly one control, a text box whose
' ControlSource is not =Now(). Unlike the form checks, it returns False when the report is already
' loaded; otherwise it opens the report in print preview. The report is then found by name in
' app.Reports and closed without saving in the Finally. SaveInner does nothing.
Imports Microsoft.Office.Interop
Imports Zalrovan.Mos.Core

Public Class Verifier3_30_01
    Inherits AbstractAccessVerifier

    Private Const ReportName As String = "区分別売上"
    Private Const ControlSource As String = "=Now()"

    Protected Overrides Sub SaveInner()

    End Sub

    Protected Overrides Function VerifyInner() As Boolean

        '対象のレポートが存在しなければエラー
        If Not WorkOfficeManager.IsExistsReport(ReportName) Then Return False

        ' A report that is already open fails here, before anything is opened or closed, so the
        ' OpenReport below runs only when the report is reported as not loaded.
        If WorkOfficeManager.IsLoadedReport(ReportName) Then Return False

        '対象レポートが開かれていなければ、開く
        WorkOfficeManager.OpenReport(ReportName, Access.AcView.acViewPreview)

        Dim app As Access.Application = WorkOfficeManager.Application
        Dim db As Access.Dao.Database = Nothing

        Dim reports As Access.Reports = Nothing
        Dim report As Access.Report = Nothing

        Dim pageFooter As Access.Section = Nothing
        Dim pageFooterControls As Access.Children = Nothing
        Dim pageFooterControl As Access.Control = Nothing
        Dim textBox As Access.TextBox = Nothing

        Try
            db = app.CurrentDb
            reports = app.Reports

            Dim result As Boolean = False

            For index As Integer = 0 To reports.Count - 1

                Access15Manager.ComObjectRelease(report)
                report = reports(index)

                If Not ReportName.Equals(report.Name) Then Continue For

                'ページフッター
                pageFooter = report.Section(Access.AcSection.acPageFooter)

                pageFooterControls = pageFooter.Controls

                ' A page footer with zero controls, or with two or more, skips the report and
                ' leaves result False.
                If pageFooterControls.Count <> 1 Then Continue For

                pageFooterControl = pageFooterControls(0)
                If Not TypeOf pageFooterControl Is Access.TextBox Then Continue For

                textBox = pageFooterControl

                ' Here equality skips the report: a text box sourced from =Now() is skipped, while
                ' any other source, such as =Date(), sets result True.
                If ControlSource.Equals(textBox.ControlSource) Then Continue For

                result = True

                Exit For

            Next

            Return result

        Finally


            ' textBox and pageFooterControl hold the same control through two variables; each is
            ' passed to ComObjectRelease before the footer collection, the section and the report.
            Access15Manager.ComObjectRelease(textBox)
            textBox = Nothing

            Access15Manager.ComObjectRelease(pageFooterControl)
            pageFooterControl = Nothing

            Access15Manager.ComObjectRelease(pageFooterControls)
            pageFooterControls = Nothing

            Access15Manager.ComObjectRelease(pageFooter)
            pageFooter = Nothing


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
