' Checks that the 顧客入力 form prints landscape on a B5 paper size. The form's Printer.PaperSize code
' is matched against the RawKind of each paper size listed by a new PrintDocument, which takes its
' PaperSizes from the default printer settings. The matching entry must have a PaperName starting
' with B5. The form is opened in preview if needed and closed without saving in the Finally.
Imports Microsoft.Office.Interop
Imports System.Drawing.Printing
Imports Zalrovan.Mos.Core

Public Class Verifier3_28_01
    Inherits AbstractAccessVerifier

    Private Const FormName As String = "顧客入力"

    Protected Overrides Sub SaveInner()
        WorkOfficeManager.DoCmdSave(Access.AcObjectType.acForm, FormName)
    End Sub

    Protected Overrides Function VerifyInner() As Boolean

        '対象のフォームが存在しなければエラー
        If Not WorkOfficeManager.IsExistsForm(FormName) Then Return False

        '対象フォームが開かれていなければ、開く
        If (Not WorkOfficeManager.IsLoadedForm(FormName)) Then WorkOfficeManager.OpenForm(FormName, Access.AcFormView.acPreview)


        Dim app As Access.Application = WorkOfficeManager.Application

        Dim db As Access.Dao.Database = Nothing
        Dim forms As Access.Forms = Nothing
        Dim form As Access.Form = Nothing
        Dim printer As Access.Printer = Nothing

        Try
            db = app.CurrentDb
            forms = app.Forms

            Dim result As Boolean = False

            For index As Integer = 0 To forms.Count - 1
                ' form is reused across iterations, so the previous index's reference is released
                ' before the next one is taken; the last one is released in the Finally.
                Access15Manager.ComObjectRelease(form)
                form = forms(index)

                If Not FormName.Equals(form.Name) Then Continue For

                printer = form.Printer

                If Not Access.AcPrintOrientation.acPRORLandscape = printer.Orientation Then Continue For

                ' The paper-size code is compared as an integer; if the default printer lists no
                ' paper with that RawKind, or the matching name does not start with B5 (for
                ' example A4), result stays False.
                Dim printerPaperKind As Integer = CInt(printer.PaperSize)

                Using pd As New PrintDocument()
                    Dim docPaperSizes As PrinterSettings.PaperSizeCollection = pd.PrinterSettings.PaperSizes
                    For Each docPaperSize As PaperSize In docPaperSizes
                        If docPaperSize.RawKind = printerPaperKind Then
                            If docPaperSize.PaperName.StartsWith("B5") Then
                                result = True
                                Exit For
                            End If
                        End If
                    Next
                End Using

                ' Exit For inside the For Each leaves only the paper-size loop, so this second
                ' exit stops the form search once a match is found.
                If result Then Exit For
            Next

            Return result

        Finally
            Access15Manager.ComObjectRelease(printer)
            printer = Nothing

            Access15Manager.ComObjectRelease(form)
            form = Nothing

            Access15Manager.ComObjectRelease(forms)
            forms = Nothing

            Access15Manager.ComObjectRelease(db)
            db = Nothing

            WorkOfficeManager.CloseForm(FormName, Access.AcCloseSave.acSaveNo)
        End Try

    End Function
End Class
