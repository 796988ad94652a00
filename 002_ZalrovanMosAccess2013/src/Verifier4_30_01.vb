' Checks that the target form has the expected record source, a RecordsetType of 0 and
' FetchDefaults switched on. The form must exist and must not already be open. VerifyInner opens
' the form in design view and scans the application's open forms for the one with the target name.
' It tests the three properties in turn and skips the form at the first mismatch. COM objects
' taken in the method are released in Finally blocks, and the form is closed without saving
' whatever the outcome.
Imports Zalrovan.Mos.Core

''' <summary>
''' 【フォームの標準設定】
''' 解答　：　フォームのレコードソース、レコードセットの種類、既定値の取得の設定をチェックする。
''' </summary>
Public Class Verifier4_30_01
    Inherits AbstractAccessVerifier

    Private Const FormName As String = "ツアー別顧客検索"
    Private Const MeanRecordSource As String = "ツアー別顧客抽出"

    Protected Overrides Sub SaveInner()
        ' Left empty, so the save step does nothing for this verifier.
        Return

    End Sub

    Protected Overrides Function VerifyInner() As Boolean

        If Not WorkOfficeManager.IsExistsForm(FormName) Then
            Return False
        Else
            ' A form that is already open is rejected outright, so the check only runs against a
            ' form this method opened itself; the close in the Finally block keeps a repeat call
            ' from failing here.
            If WorkOfficeManager.IsLoadedForm(FormName) Then
                Return False
            End If
        End If

        WorkOfficeManager.OpenForm(FormName, Microsoft.Office.Interop.Access.AcFormView.acDesign)

        Dim app As Microsoft.Office.Interop.Access.Application = WorkOfficeManager.Application

        Dim db As Microsoft.Office.Interop.Access.Dao.Database = Nothing
        Dim project As Microsoft.Office.Interop.Access.CurrentProject = Nothing
        Dim forms As Microsoft.Office.Interop.Access.Forms = Nothing

        Try

            db = app.CurrentDb()
            project = app.CurrentProject
            forms = app.Forms

            Dim result As Boolean = False

            ' result is never reset and the loop has no exit, so one matching form is enough for
            ' True.
            For i As Integer = 0 To forms.Count - 1
                Dim form As Microsoft.Office.Interop.Access.Form = Nothing
                Dim refSection As Microsoft.Office.Interop.Access.Section = Nothing
                Dim refChildren As Microsoft.Office.Interop.Access.Children = Nothing

                Try

                    form = forms.Item(i)
                    If Not FormName.Equals(form.Name) Then
                        Continue For
                    End If

                    If Not MeanRecordSource.Equals(form.RecordSource) Then
                        Continue For
                    End If

                    If Not form.RecordsetType = 0 Then
                        Continue For
                    End If

                    If Not form.FetchDefaults Then
                        Continue For
                    End If

                    result = True

                Finally
                    Access15Manager.ComObjectRelease(form)

                End Try

            Next

            Return result

        Finally
            Access15Manager.ComObjectRelease(forms)
            Access15Manager.ComObjectRelease(project)
            Access15Manager.ComObjectRelease(db)

            If WorkOfficeManager.IsLoadedForm(FormName) Then
                WorkOfficeManager.CloseForm(FormName, Microsoft.Office.Interop.Access.AcCloseSave.acSaveNo)
            End If
        End Try

    End Function

End Class
