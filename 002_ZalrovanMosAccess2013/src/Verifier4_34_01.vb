' Checks the target report's printer margins and its data-only print setting. VerifyInner requires
' that the report exists and is not already open, then opens it in design view and finds it among
' the open reports. It reads the report's Printer object, where the top and bottom margins must be
' 851, the left and right margins 1701, and DataOnly must be True. Printer and report references
' are released per iteration, and the report is closed without saving.
Imports Zalrovan.Mos.Core

''' <summary>
''' 【印刷】
''' 解答　：　レポートのプリンターの上下余白(851)と左右余白(1701)をチェックする。
'''　　　　　　[データのみ印刷]が設定されていることをチェックする。
''' </summary>
Public Class Verifier4_34_01
    Inherits AbstractAccessVerifier

    Private Const ReportName As String = "予約一覧"

    Protected Overrides Sub SaveInner()
        ' Left empty, so nothing is saved for this verifier.
        Return

    End Sub

    Protected Overrides Function VerifyInner() As Boolean

        If Not WorkOfficeManager.IsExistsReport(ReportName) Then
            Return False
        Else
            ' A report that is already open is rejected, which also means the open call below
            ' always runs once this point is passed.
            If WorkOfficeManager.IsLoadedReport(ReportName) Then
                Return False
            End If
        End If

        If Not WorkOfficeManager.IsLoadedReport(ReportName) Then
            WorkOfficeManager.OpenReport(ReportName, Microsoft.Office.Interop.Access.AcView.acViewDesign)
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
                Dim printer As Microsoft.Office.Interop.Access.Printer = Nothing

                Try

                    report = reports.Item(i)
                    If Not ReportName.Equals(report.Name) Then
                        Continue For
                    End If

                    printer = report.Printer
                    ' Each margin is compared for exact equality, and any other value skips the
                    ' report.
                    If Not printer.TopMargin = 851 Then
                        Continue For
                    End If

                    If Not printer.BottomMargin = 851 Then
                        Continue For
                    End If

                    If Not printer.LeftMargin = 1701 Then
                        Continue For
                    End If

                    If Not printer.RightMargin = 1701 Then
                        Continue For
                    End If

                    If Not printer.DataOnly Then
                        Continue For
                    End If

                    ' result is never reset, so a later non-matching report cannot undo a match.
                    result = True
                Finally
                    Access15Manager.ComObjectRelease(printer)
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

End Class
