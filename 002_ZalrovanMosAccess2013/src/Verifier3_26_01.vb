' Checks that the 顧客入力 form's footer section contains exactly one control, an image whose Picture
' is ロゴ.png. It follows the same sequence as the other form checks: open in preview if not loaded,
' find the form by name in app.Forms, and inspect the section. The form is then closed without
' saving in the Finally, after every COM reference has been passed to ComObjectRelease. SaveInner
' saves the form through DoCmdSave.
Imports Microsoft.Office.Interop
Imports Zalrovan.Mos.Core

Public Class Verifier3_26_01
    Inherits AbstractAccessVerifier

    Private Const FormName As String = "顧客入力"
    Private Const MeanPictureName As String = "ロゴ.png"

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
                Dim section As Access.Section = Nothing
                Dim controls As Access.Children = Nothing

                Try
                    form = forms(index)

                    If Not FormName.Equals(form.Name) Then Continue For

                    'フォームフッターセクションを取得
                    section = form(Access.AcSection.acFooter)

                    controls = section.Controls

                    ' Exactly one footer control is allowed, so a footer with the image plus a
                    ' label (count 2) fails.
                    If controls.Count <> 1 Then Continue For

                    Dim control As Access.Control = Nothing

                    For indexControls As Integer = 0 To controls.Count - 1
                        Try
                            control = controls(indexControls)

                            ' Continue For inside the Try still runs the Finally, so a skipped
                            ' control is released before the next index is read.
                            If Not TypeOf control Is Access.Image Then Continue For

                            ' String.Equals is ordinal and case-sensitive, so Picture must be
                            ' exactly ロゴ.png; ロゴ.PNG or a value with a folder prefix fails.
                            If Not MeanPictureName.Equals(control.Picture) Then Continue For

                            result = True

                            ' This leaves only the control loop; the outer loop keeps going over
                            ' the remaining forms, but result stays True once set.
                            Exit For

                        Finally
                            Access15Manager.ComObjectRelease(control)
                            control = Nothing
                        End Try
                    Next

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
