' Verifies that the named report, opened in Design view, groups first on the expected field in
' ascending order. It must also have 33 controls in all and seven in the first group header, and
' in Mistake mode it must have no second group level. VerifyInner walks the open Reports
' collection, runs the checks in order and stops at the first report that passes them all.
' GetGroupLevel returns Nothing when a level cannot be read. All COM objects are released in
' Finally, and the report is closed without saving.
Imports Microsoft.Office.Interop.Access

Imports Zalrovan.Mos.Core


Public Class Verifier2_35_01
    Inherits AbstractAccessVerifier

    Private Const ReportName As String = "都道府県別リスト"
    Private Const MeanRecordSource As String = "会員名簿"
    Private Const MeanGroupLevel As String = "都道府県"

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
        Dim gp2 As GroupLevel = Nothing
        Dim controls As Controls = Nothing
        Dim control As Microsoft.Office.Interop.Access.Control = Nothing
        Dim header As Section = Nothing

        Try

            db = app.CurrentDb()
            reports = app.Reports

            Dim tf As Boolean = False
            For i As Integer = 0 To reports.Count - 1

                Access15Manager.ComObjectRelease(report)
                ' The report held from the previous pass is released before the next one is taken;
                ' the last report is released in Finally.
                report = reports(i)
                If (ReportName.Equals(report.Name) = False) Then
                    Continue For
                End If

                ' RecordSource must equal the expected name exactly.
                If (MeanRecordSource.Equals(report.RecordSource) = False) Then
                    Continue For
                End If

                ' グループ
                gp = GetGroupLevel(report, 0)
                ' Nothing means no first group level could be read, so a report without grouping
                ' fails here.
                If (gp Is Nothing) Then
                    Continue For
                End If


                ' The first group level's ControlSource must match the expected field name
                ' exactly.
                If (MeanGroupLevel.Equals(gp.ControlSource) = False) Then
                    Continue For
                End If

                ' In Access a SortOrder of False means ascending, so a first group sorted
                ' descending fails.
                If (False.Equals(gp.SortOrder) = False) Then
                    Continue For
                End If

                If (Mode = TestMode.Mistake) Then
                    ' グループ2
                    gp2 = GetGroupLevel(report, 1)
                    ' In Mistake mode any second group level fails the report. Other modes do not
                    ' look at it.
                    If (gp2 IsNot Nothing) Then
                        Continue For
                    End If
                End If

                controls = report.Controls
                ' Both branches require exactly 33 controls, so the mode does not change this
                ' check.
                If (Mode = TestMode.Mistake) Then
                    If (controls.Count <> 33) Then
                        Continue For
                    End If

                Else
                    If (controls.Count <> 33) Then
                        Continue For
                    End If

                End If

                ' This is the header section of the first group level, and it must hold exactly
                ' seven controls.
                header = report.Section(AcSection.acGroupLevel1Header)
                If (header.Controls.Count <> 7) Then
                    Continue For
                End If

                ' The loop stops at the first report that passes, and that report is released in
                ' Finally.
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

            Access15Manager.ComObjectRelease(gp2)
            gp2 = Nothing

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
            ' Index 0 asks for the first group level and 1 for the second. A level that cannot be
            ' read raises an exception, which the Catch below turns into a Nothing result.
            level = report.GroupLevel(index)
            Return level

        Catch ex As Exception
            Access15Manager.ComObjectRelease(level)
            level = Nothing

        End Try
        Return Nothing
    End Function


End Class
