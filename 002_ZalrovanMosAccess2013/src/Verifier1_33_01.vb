' Checks that the database-level property named by PropertyName holds MeanThemeName, provided the
' report named by ReportName is among the open reports. VerifyInner opens that report in design
' view if needed and finds it in the open reports. It then reads the property from db.Properties
' rather than from the report itself. The Finally block releases the COM references and closes the
' report without saving; SaveInner saves the report.
Imports System.Runtime.InteropServices.Marshal
Imports Access = Microsoft.Office.Interop.Access
Imports Microsoft.Office.Interop.Access.Dao
Imports Zalrovan.Mos.Core
Imports Zalrovan.Mos.Core.Access15Manager

Public Class Verifier1_33_01
    Inherits AbstractAccessVerifier

    Private Const ReportName As String = "予約一覧表"
    Private Const PropertyName As String = "Theme Resource Name"
    Private Const MeanThemeName As String = "オーガニック"

    Protected Overrides Sub SaveInner()
        WorkOfficeManager.DoCmdSave(Access.AcObjectType.acReport, ReportName)
    End Sub

    Protected Overrides Function VerifyInner() As Boolean
        If Not WorkOfficeManager.IsLoadedReport(ReportName) Then
            WorkOfficeManager.OpenReport(ReportName, Access.AcView.acViewDesign)
        End If

        Dim app As Access.Application = WorkOfficeManager.Application
        Dim db As Database = Nothing
        Dim reports As Access.Reports = Nothing
        Dim report As Access.Report = Nothing
        Dim prop As Access.Dao.Properties = Nothing
        Dim prop_ As Access.Dao.[Property] = Nothing

        Try
            db = app.CurrentDb
            reports = app.Reports

            Dim result As Boolean = False
            For i As Integer = 0 To reports.Count - 1
                ComObjectRelease(report)
                report = reports.Item(i)
                If Not ReportName.Equals(report.Name) Then
                    Continue For

                End If

                ' The theme value comes from the database's properties, so the report loop only
                ' confirms the report is present. Item throws if the property is missing, and the
                ' exception propagates after the Finally cleanup.
                prop = db.Properties
                prop_ = prop.Item(PropertyName)
                If Not MeanThemeName.Equals(prop_.Value) Then
                    Continue For
                End If

                result = True
                Exit For
            Next

            Return result

        Finally
            ComObjectRelease(prop_)
            ComObjectRelease(prop)
            ComObjectRelease(report)
            ComObjectRelease(reports)
            ComObjectRelease(db)

            If WorkOfficeManager.IsLoadedReport(ReportName) Then
                WorkOfficeManager.CloseReport(ReportName, Access.AcCloseSave.acSaveNo)
            End If
        End Try
    End Function

End Class
