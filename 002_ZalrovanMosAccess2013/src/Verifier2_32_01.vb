' Verifies that the named form, opened in Design view, has exactly 29 controls in its detail
' section. SaveInner saves that form. VerifyInner finds the form by name in the open Forms
' collection and counts its detail controls. There is no close step, so the form stays loaded
' after the check.
Imports Microsoft.Office.Interop

Imports Zalrovan.Mos.Core


Public Class Verifier2_32_01
    Inherits AbstractAccessVerifier

    Protected Overrides Sub SaveInner()
        WorkOfficeManager.DoCmdSave(Microsoft.Office.Interop.Access.AcObjectType.acForm, "メッセージボックス")
    End Sub

    Protected Overrides Function VerifyInner() As Boolean
        If (WorkOfficeManager.IsExistsForm("メッセージボックス") = False) Then
            Return False
        End If

        If (WorkOfficeManager.IsLoadedForm("メッセージボックス") = False) Then
            ' Design view is used here, where the other form checks use normal view.
            WorkOfficeManager.OpenForm("メッセージボックス", Microsoft.Office.Interop.Access.AcFormView.acDesign)
        End If

        Dim app As Microsoft.Office.Interop.Access.Application = WorkOfficeManager.Application
        Dim db As Microsoft.Office.Interop.Access.Dao.Database = Nothing
        Dim forms As Microsoft.Office.Interop.Access.Forms = Nothing

        Try

            db = app.CurrentDb()
            forms = app.Forms

            Dim tf As Boolean = False

            For i As Integer = 0 To forms.Count - 1
                Dim form As Microsoft.Office.Interop.Access.Form = Nothing
                form = forms(i)
                ' Forms that do not match are released right here, because the Try/Finally below
                ' covers only the matching form.
                If ("メッセージボックス".Equals(form.Name) = False) Then
                    Access15Manager.ComObjectRelease(form)
                    form = Nothing
                    Continue For
                End If

                ' メッセージボックス
                Dim section As Microsoft.Office.Interop.Access.Section = Nothing
                Dim children As Microsoft.Office.Interop.Access.Children = Nothing

                Try
                    section = form(Microsoft.Office.Interop.Access.AcSection.acDetail)
                    children = section.Controls
                    ' Continue For still runs the Finally block, so the controls collection and
                    ' the form are released even when the count is wrong.
                    If (children.Count <> 29) Then
                        Continue For
                    End If

                    ' tf becomes true only once the name and the detail count of 29 have both
                    ' matched.
                    tf = True

                Finally
                    Access15Manager.ComObjectRelease(children)
                    children = Nothing

                    Access15Manager.ComObjectRelease(form)
                    form = Nothing
                End Try

            Next

            Return tf

        Finally
            ' Only the collection and the database are released here, so the form opened above
            ' remains loaded.
            Access15Manager.ComObjectRelease(forms)
            forms = Nothing
            Access15Manager.ComObjectRelease(db)
            db = Nothing

        End Try

    End Function


End Class
