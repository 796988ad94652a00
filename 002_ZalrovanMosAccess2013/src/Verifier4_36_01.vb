' Checks that the report named by ReportName exists and, once open in print preview, uses
' MeanRecordSource as its record source. VerifyInner opens the report only when it is not already
' loaded, then scans the open Reports collection for it. It always closes the report without
' saving, so the check leaves no change behind. Each COM object taken from Access is released in a
' Finally block.
Imports Microsoft.Office.Interop
Imports Zalrovan.Mos.Core

Public Class Verifier4_36_01
    Inherits AbstractAccessVerifier

    Private Const ReportName As String = "おすすめツアー一覧"
    Private Const MeanRecordSource As String = "おすすめツアー抽出"

    Protected Overrides Sub SaveInner()
        Me.WorkOfficeManager.DoCmdSave(Access.AcObjectType.acReport, Me.ReportName)
    End Sub

    Protected Overrides Function VerifyInner() As Boolean
        If Not Me.WorkOfficeManager.IsExistsReport(Me.ReportName) Then
            Return False
        End If

        ' Application.Reports lists only open reports, so the report must be loaded before the
        ' scan below can find it.
        If Not Me.WorkOfficeManager.IsLoadedReport(Me.ReportName) Then
            Me.WorkOfficeManager.OpenReport(Me.ReportName, Access.AcView.acViewPreview)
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
                    Dim section As Access.Section = Nothing
                    Dim children As Access.Children = Nothing

                    Try
                        report = reports.Item(i)

                        ' Both the name and the record source must match exactly, since
                        ' String.Equals compares ordinally and case-sensitively. Any other open
                        ' report is skipped but is still released by the Finally.
                        If Not Me.ReportName.Equals(report.Name) Then
                            Continue For
                        End If

                        If Not Me.MeanRecordSource.Equals(report.RecordSource) Then
                            Continue For
                        End If

                        ret = True
                    Finally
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
            ' Runs even after an early Return or an exception, and closes with acSaveNo so that
            ' verifying never persists changes.
            If Me.WorkOfficeManager.IsLoadedReport(Me.ReportName) Then
                Me.WorkOfficeManager.CloseReport(Me.ReportName, Access.AcCloseSave.acSaveNo)
            End If
        End Try
    End Function
End Class
