' Checks that the 区分別売上 report's Picture property is exactly 背景.jpg, after confirming that both
' the report and the 受注 table exist. A report that is already loaded fails. Otherwise the report
' is opened in print preview, found by name in app.Reports, and closed without saving in the
' Finally. SaveInner does nothing.
Imports Microsoft.Office.Interop
Imports Zalrovan.Mos.Core

Public Class Verifier3_31_01
    Inherits AbstractAccessVerifier

    Private Const ReportName As String = "区分別売上"
    Private Const MeanTableName As String = "受注"
    Private Const PictureName As String = "背景.jpg"

    Protected Overrides Sub SaveInner()

    End Sub

    Protected Overrides Function VerifyInner() As Boolean

        '対象のレポートが存在しなければエラー
        If Not WorkOfficeManager.IsExistsReport(ReportName) Then Return False

        ' The 受注 table must exist even though only the report is inspected afterwards; without it
        ' the check fails before the report is opened.
        If Not WorkOfficeManager.IsExistsTable(MeanTableName) Then Return False

        If WorkOfficeManager.IsLoadedReport(ReportName) Then Return False

        '対象レポートが開かれていなければ、開く
        WorkOfficeManager.OpenReport(ReportName, Access.AcView.acViewPreview)

        Dim app As Access.Application = WorkOfficeManager.Application
        Dim db As Access.Dao.Database = Nothing

        Dim reports As Access.Reports = Nothing
        Dim report As Access.Report = Nothing


        Try
            db = app.CurrentDb
            reports = app.Reports

            Dim result As Boolean = False

            For index As Integer = 0 To reports.Count - 1

                Access15Manager.ComObjectRelease(report)
                report = reports(index)

                If Not ReportName.Equals(report.Name) Then Continue For

                ' The comparison is ordinal, so a Picture value carrying a folder path, or an
                ' extension in a different case such as .JPG, does not match.
                If Not PictureName.Equals(report.Picture) Then Continue For

                result = True

                Exit For

            Next

            Return result

        Finally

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
