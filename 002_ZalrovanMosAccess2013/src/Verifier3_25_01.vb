' Checks that the 顧客入力 form's detail section holds exactly 12 controls and that none of them is a
' text box named TEL or a label captioned TEL. VerifyInner opens the form in preview when it is
' not loaded and then finds it by name among the open forms in app.Forms. It walks the detail
' controls and, once the Try is entered, closes the form without saving on every path. SaveInner
' saves the same form through DoCmdSave, and each COM reference goes to
' Access15Manager.ComObjectRelease and is set to Nothing in a Finally, innermost first.
Imports Microsoft.Office.Interop
Imports Zalrovan.Mos.Core

Public Class Verifier3_25_01
    Inherits AbstractAccessVerifier

    Private Const FormName As String = "顧客入力"
    Private Const ControlName As String = "TEL"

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

            ' app.Forms holds only open forms, which is why the form is opened above; the loop
            ' matches each entry by name rather than indexing by name.
            For index As Integer = 0 To forms.Count - 1
                Dim form As Access.Form = Nothing
                Dim section As Access.Section = Nothing
                Dim controls As Access.Children = Nothing

                Try
                    form = forms(index)

                    If Not FormName.Equals(form.Name) Then Continue For

                    '詳細セクションを取得
                    section = form(Access.AcSection.acDetail)

                    controls = section.Controls

                    ' Any count other than 12 skips the form and leaves result False, so a detail
                    ' section with 13 controls fails even when TEL is gone.
                    If controls.Count <> 12 Then Continue For

                    Dim control As Access.Control = Nothing

                    For indexControls As Integer = 0 To controls.Count - 1
                        Try
                            control = controls(indexControls)

                            ' One matching control returns False at once; the inner and outer
                            ' Finally blocks still run, so the control, section, form and
                            ' collections are released and the form is closed.
                            If TypeOf control Is Access.TextBox AndAlso ControlName.Equals(control.Name) Then
                                Return False
                            End If

                            If TypeOf control Is Access.Label AndAlso ControlName.Equals(control.Caption) Then
                                Return False
                            End If

                            Debug.WriteLine(control.Name)

                        Finally
                            Access15Manager.ComObjectRelease(control)
                            control = Nothing
                        End Try
                    Next

                    ' Reached only when all 12 controls have passed both the text box and the
                    ' label check.
                    result = True

                Finally
                    Access15Manager.ComObjectRelease(controls)
                    controls = Nothing

                    Access15Manager.ComObjectRelease(section)
                    section = Nothing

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
