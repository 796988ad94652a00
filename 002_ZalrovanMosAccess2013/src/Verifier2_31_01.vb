' Verifies that the database's theme property names the expected theme, but only when the named
' form exists and is not already open. VerifyInner opens the form and finds it in the open Forms
' collection. It then reads the "Theme Resource Name" property from the database's own properties,
' not from the form. SaveInner does nothing, and the form is closed without saving at the end.
Imports Microsoft.Office.Interop.Access

Imports Zalrovan.Mos.Core
''' <summary>
''' 標準設定済テーマ
'''
''' </summary>
Public Class Verifier2_31_01
    Inherits AbstractAccessVerifier

    Private Const FormName As String = "講座入力"
    Private Const PropertyName As String = "Theme Resource Name"
    Private Const MeanThemeName As String = "レトロスペクト"


    Protected Overrides Sub SaveInner()
    End Sub

    Protected Overrides Function VerifyInner() As Boolean

        If (WorkOfficeManager.IsExistsForm(FormName) = False) Then
            Return False
        End If

        ' A form that is already open before verification fails outright, so the check below
        ' always opens the form.
        If (WorkOfficeManager.IsLoadedForm(FormName) = True) Then
            Return False
        End If

        If (WorkOfficeManager.IsLoadedForm(FormName) = False) Then
            WorkOfficeManager.OpenForm(FormName, AcFormView.acNormal)
        End If

        Dim app As Microsoft.Office.Interop.Access.Application = WorkOfficeManager.Application

        Dim db As Microsoft.Office.Interop.Access.Dao.Database = Nothing
        Dim forms As Forms = Nothing
        Dim iForm As Microsoft.Office.Interop.Access.Form = Nothing
        Dim properties As Microsoft.Office.Interop.Access.Dao.Properties = Nothing
        Dim prop As Microsoft.Office.Interop.Access.Dao.Property = Nothing
        Try
            db = app.CurrentDb()
            forms = app.Forms

            Dim tf As Boolean = False

            For i As Integer = 0 To forms.Count - 1

                ' The form held from the previous pass is released before the next one is taken;
                ' the last form is released in Finally.
                Access15Manager.ComObjectRelease(iForm)
                iForm = forms(i)
                If (FormName.Equals(iForm.Name) = False) Then
                    Continue For
                End If

                ' The theme is read from the database itself. The form lookup only decides whether
                ' this read happens.
                properties = db.Properties
                prop = properties(PropertyName)

                ' String.Equals(Object) is true only when Value is a string with exactly the
                ' expected characters.
                If (MeanThemeName.Equals(prop.Value) = False) Then
                    Continue For
                End If

                tf = True
                Exit For

            Next i

            Return tf


        Finally
            Access15Manager.ComObjectRelease(prop)
            prop = Nothing
            Access15Manager.ComObjectRelease(properties)
            properties = Nothing
            Access15Manager.ComObjectRelease(iForm)
            iForm = Nothing
            Access15Manager.ComObjectRelease(forms)
            forms = Nothing
            Access15Manager.ComObjectRelease(db)
            db = Nothing

            If (WorkOfficeManager.IsLoadedForm(FormName) = True) Then
                WorkOfficeManager.CloseForm(FormName, AcCloseSave.acSaveNo)
            End If
        End Try

    End Function


End Class
