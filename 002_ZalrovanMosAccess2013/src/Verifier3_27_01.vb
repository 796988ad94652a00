' Checks that the 顧客入力 form's Printer margins equal the expected values: 1134 for top and bottom,
' and 1701 for left and right. The form is opened in preview if needed and found by name in
' app.Forms. After its Printer is inspected, the form is closed without saving in the Finally.
' SaveInner saves it through DoCmdSave.
Imports Microsoft.Office.Interop
Imports Zalrovan.Mos.Core

Public Class Verifier3_27_01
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

        Dim currentProj As Access.CurrentProject = Nothing

        Dim forms As Access.Forms = Nothing

        Try
            db = app.CurrentDb
            currentProj = app.CurrentProject
            forms = app.Forms

            Dim result As Boolean = False

            For index As Integer = 0 To forms.Count - 1
                Dim form As Access.Form = Nothing
                Dim printer As Access.Printer = Nothing
                Try
                    form = forms(index)

                    If Not FormName.Equals(form.Name) Then Continue For

                    printer = form.Printer

                    ' All four margins must match exactly; a form with top 1134 but bottom 1133 is
                    ' skipped and result stays False.
                    If 1134 <> printer.TopMargin Then Continue For
                    If 1134 <> printer.BottomMargin Then Continue For
                    If 1701 <> printer.LeftMargin Then Continue For
                    If 1701 <> printer.RightMargin Then Continue For

                    result = True

                Finally
                    ' The Printer is released before the form it was read from, in reverse of the
                    ' order in which the references were taken.
                    Access15Manager.ComObjectRelease(printer)
                    printer = Nothing

                    Access15Manager.ComObjectRelease(form)
                    form = Nothing
                End Try
            Next

            Return result

        Finally
            Access15Manager.ComObjectRelease(forms)
            forms = Nothing

            Access15Manager.ComObjectRelease(currentProj)
            currentProj = Nothing

            Access15Manager.ComObjectRelease(db)
            db = Nothing

            WorkOfficeManager.CloseForm(FormName, Access.AcCloseSave.acSaveNo)
        End Try

    End Function
End Class
