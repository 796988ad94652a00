' Verifies the named report opened in Design view: its record source, its total control count, its
' grouping in Mistake mode and the number of controls in its report header. VerifyInner walks the
' open Reports collection and stops at the first report that passes every check. It releases all
' COM objects in Finally and then closes the report without saving. GetGroupLevel turns a failed
' group level lookup into Nothing, so the caller can test whether grouping is absent.
Imports Microsoft.Office.Interop.Access

Imports Zalrovan.Mos.Core

Public Class Verifier2_34_01
    Inherits AbstractAccessVerifier

    Private Const ReportName As String = "都道府県別リスト"
    Private Const MeanRecordSource As String = "会員名簿"

    Public Sub New()

    End Sub

    Protected Overrides Sub SaveInner()
        WorkOfficeManager.DoCmdSave(Microsoft.Office.Interop.Access.AcObjectType.acReport, ReportName)
    End Sub

    Protected Overrides Function VerifyInner() As Boolean

        If (WorkOfficeManager.IsExistsReport(ReportName) = False) Then
            Return False
        End If

        If (WorkOfficeManager.IsLoadedReport(ReportName) = False) Then
            WorkOfficeManager.OpenReport(ReportName, Microsoft.Office.Interop.Access.AcView.acViewDesign)
        End If

        Dim app As Microsoft.Office.Interop.Access.Application = WorkOfficeManager.Application
        Dim db As Microsoft.Office.Interop.Access.Dao.Database = Nothing
        Dim reports As Microsoft.Office.Interop.Access.Reports = Nothing

        Dim report As Report = Nothing
        Dim printer As Printer = Nothing
        Dim gp As GroupLevel = Nothing
        Dim controls As Controls = Nothing
        Dim control As Microsoft.Office.Interop.Access.Control = Nothing
        Dim header As Section = Nothing
        Try
            db = app.CurrentDb()
            reports = app.Reports

            Dim tf As Boolean = False
            For i As Integer = 0 To reports.Count - 1
                ' The report held from the previous pass is released before the next one is taken;
                ' the last report is released in Finally.
                Access15Manager.ComObjectRelease(report)
                report = reports(i)

                If (ReportName.Equals(report.Name) = False) Then
                    Continue For
                End If

                ' RecordSource must equal the expected name exactly; any other text fails.
                If (MeanRecordSource.Equals(report.RecordSource) = False) Then
                    Continue For
                End If

                controls = report.Controls
                ' Mistake mode needs exactly 26 controls and no group level at index 0. Other
                ' modes accept 26 or 33, so a report with 30 controls fails in every mode.
                If (Mode = TestMode.Mistake) Then
                    If (controls.Count <> 26) Then
                        Continue For
                    End If

                    ' グループ
                    gp = GetGroupLevel(report, 0)
                    ' A non-Nothing level means the report has grouping, which fails it in Mistake
                    ' mode.
                    If (gp IsNot Nothing) Then
                        Continue For
                    End If

                Else
                    If ((controls.Count <> 26) AndAlso (controls.Count <> 33)) Then
                        Continue For
                    End If

                End If

                header = report.Section(AcSection.acHeader)
                ' In every mode the report header must hold exactly four controls.
                If (header.Controls.Count <> 4) Then
                    Continue For
                End If

                ' The loop stops at the first matching report, which stays in report until Finally
                ' releases it.
                tf = True
                Exit For

            Next

            Return tf

        Finally
            Access15Manager.ComObjectRelease(header)
            header = Nothing

            Access15Manager.ComObjectRelease(control)
            control = Nothing

            Access15Manager.ComObjectRelease(controls)
            controls = Nothing

            Access15Manager.ComObjectRelease(gp)
            gp = Nothing

            Access15Manager.ComObjectRelease(printer)
            printer = Nothing

            Access15Manager.ComObjectRelease(report)
            report = Nothing

            Access15Manager.ComObjectRelease(reports)
            reports = Nothing

            Access15Manager.ComObjectRelease(db)
            db = Nothing

            ' The report is closed with acSaveNo, and only if it is still loaded.
            If (WorkOfficeManager.IsLoadedReport(ReportName) = True) Then
                WorkOfficeManager.CloseReport(ReportName, AcCloseSave.acSaveNo)
            End If
        End Try

    End Function

    ''' <summary>
    ''' 指定のグルーピングを取得する
    ''' </summary>
    ''' <param name="index">グルーピング順序</param>
    ''' <returns>取得したグルーピング</returns>
    <DebuggerStepThrough()> _
    Private Function GetGroupLevel(ByVal report As Report, ByVal index As Integer) As GroupLevel
        Dim level As GroupLevel = Nothing

        Try
            ' Any exception from this lookup, such as asking for a level the report does not
            ' define, is caught, and the function then returns Nothing.
            level = report.GroupLevel(index)
            Return level

        Catch ex As Exception
            Access15Manager.ComObjectRelease(level)
            level = Nothing

        End Try
        Return Nothing
    End Function

End Class
