' Verifies that the named form, opened in normal view, holds exactly one label whose caption and
' Top both match and has a total control count that the test mode allows. SaveInner saves the
' form. VerifyInner opens the form if needed, finds it by name in the application's Forms
' collection and counts the matching labels. Every COM object taken along the way is released in
' Finally blocks. At the end the form is closed without saving, whether or not this method opened
' it.
Imports Microsoft.Office.Interop.Access

Imports Zalrovan.Mos.Core


Public Class Verifier2_29_01
    Inherits AbstractAccessVerifier

    Private Const FormName As String = "講座入力"
    Private Const MeanTitle As String = "講座情報入力"

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Accepted label Top values, compared exactly as integers: a label at 57 or 60 passes, but one
    ''' at 58 does not.
    ''' </summary>
    Private Shared MeanTops As List(Of Integer) = New List(Of Integer)(New Integer() {57, 60})

    Protected Overrides Sub SaveInner()
        WorkOfficeManager.DoCmdSave(AcObjectType.acForm, FormName)
    End Sub

    Protected Overrides Function VerifyInner() As Boolean

        If (WorkOfficeManager.IsExistsForm(FormName) = False) Then
            Return False
        End If

        ' The form is opened first because only loaded forms appear in app.Forms, so a closed form
        ' would never be found by the loop below.
        If (WorkOfficeManager.IsLoadedForm(FormName) = False) Then
            WorkOfficeManager.OpenForm(FormName, AcFormView.acNormal)
        End If


        Dim app As Microsoft.Office.Interop.Access.Application = WorkOfficeManager.Application

        Dim db As Microsoft.Office.Interop.Access.Dao.Database = Nothing
        Dim currentProject As CurrentProject = Nothing

        Dim forms As Forms = Nothing
        Try

            db = app.CurrentDb()
            currentProject = app.CurrentProject

            forms = app.Forms
            Dim tf As Boolean = False

            For i As Integer = 0 To forms.Count - 1

                Dim iForm As Microsoft.Office.Interop.Access.Form = Nothing
                Dim controls As Controls = Nothing
                Try
                    iForm = forms(i)

                    If (FormName.Equals(iForm.Name) = False) Then
                        Continue For
                    End If

                    controls = iForm.Controls
                    ' Mistake mode needs exactly 15 controls, while other modes accept 15 to 17. A
                    ' form with 16 controls therefore passes normally but is skipped in Mistake
                    ' mode.
                    If (Mode = TestMode.Mistake) Then
                        If (controls.Count <> 15) Then
                            Continue For
                        End If

                    Else
                        If (controls.Count < 15) Or (controls.Count > 17) Then
                            Continue For
                        End If

                    End If


                    Dim count As Integer = 0
                    Dim label As Microsoft.Office.Interop.Access.Control = Nothing
                    For k As Integer = 0 To controls.Count - 1

                        Try
                            label = controls(k)
                            ' A control counts only if it is a Label, carries the expected caption
                            ' and sits at an accepted Top. Any failing check skips the increment
                            ' below.
                            If (TypeOf label Is Microsoft.Office.Interop.Access.Label = False) Then
                                Continue For
                            End If


                            If (MeanTitle.Equals(label.Caption) = False) Then
                                Continue For
                            End If

                            If (MeanTops.Contains(label.Top) = False) Then
                                Continue For
                            End If


                        Finally
                            ' Finally runs even when Continue For leaves the Try, so each control
                            ' is released on every pass, whether it matched or not.
                            Access15Manager.ComObjectRelease(label)
                            label = Nothing
                        End Try


                        count = count + 1

                    Next k


                    ' Exactly one matching label is required: two such labels, one at 57 and one
                    ' at 60, give count 2 and fail.
                    tf = (count = 1)

                Finally
                    Access15Manager.ComObjectRelease(controls)
                    controls = Nothing

                    Access15Manager.ComObjectRelease(iForm)
                    iForm = Nothing
                End Try

            Next

            Return tf

        Finally
            Access15Manager.ComObjectRelease(forms)
            forms = Nothing

            Access15Manager.ComObjectRelease(currentProject)
            currentProject = Nothing

            Access15Manager.ComObjectRelease(db)
            db = Nothing

            ' Closing with acSaveNo leaves the form's design as the check found it.
            If (WorkOfficeManager.IsLoadedForm(FormName) = True) Then
                WorkOfficeManager.CloseForm(FormName, AcCloseSave.acSaveNo)
            End If

        End Try

    End Function


End Class
