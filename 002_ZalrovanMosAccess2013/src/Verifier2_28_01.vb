' Checks the form "講座入力". The form is opened in normal view if it is not already loaded. It must
' have a set number of controls, all six ControlNames present as text boxes or check boxes, and
' its "講座コード" control at Top 345. VerifyInner finds the form by name among the application's open
' Forms and releases each COM object it takes. At the end it closes the form without saving,
' whether or not the form was open before.
Imports Zalrovan.Mos.Core
Imports Zalrovan.Mos.Core.Access15Manager

Imports Microsoft.Office.Interop

Imports Microsoft.Office.Interop.Access.Dao

Public Class Verifier2_28_01
    Inherits AbstractAccessVerifier

    Private Const FormName As String = "講座入力"

    Private Shared ReadOnly ControlNames As List(Of String) = New List(Of String)({"講座コード", "講座名", "単価", "日数", "区分コード", "申込受付中"})

    ''' <summary>
    ''' Saves the form design through the manager's DoCmdSave.
    ''' </summary>
    Protected Overrides Sub SaveInner()
        WorkOfficeManager.DoCmdSave(Access.AcObjectType.acForm, FormName)
    End Sub

    Protected Overrides Function VerifyInner() As Boolean
        If Not WorkOfficeManager.IsExistsForm(FormName) Then
            Return False
        End If
        ' The form is opened so that it appears in app.Forms, which holds only open forms and is
        ' what the loop below searches.
        If Not WorkOfficeManager.IsLoadedForm(FormName) Then
            WorkOfficeManager.OpenForm(FormName, Access.AcFormView.acNormal)
        End If

        Dim app As Access.Application = WorkOfficeManager.Application

        Dim db As Database = Nothing
        Dim pj As Access.CurrentProject = Nothing
        Dim fms As Access.Forms = Nothing
        Try
            db = app.CurrentDb
            pj = app.CurrentProject
            fms = app.Forms

            Dim result As Boolean = False
            For fmIndex As Integer = 0 To fms.Count - 1
                Dim fm As Access.Form = Nothing
                Dim ctls As Access.Controls = Nothing
                Try
                    fm = fms(fmIndex)

                    If Not FormName.Equals(fm.Name) Then
                        Continue For
                    End If

                    ctls = fm.Controls
                    ' Test mode needs exactly 15 controls; otherwise 15 or 17 pass.
                    If Mode = TestMode.Test Then
                        If Not ctls.Count = 15 Then
                            Continue For
                        End If
                    Else
                        If Not ctls.Count = 15 AndAlso
                           Not ctls.Count = 17 Then
                            Continue For
                        End If
                    End If

                    Dim counter As Integer = 0
                    Dim ctl As Access.Control = Nothing
                    For ctlIndex As Integer = 0 To ctls.Count - 1
                        Try
                            ctl = ctls(ctlIndex)

                            ' Counts only text boxes and check boxes whose Name is in
                            ' ControlNames; ctl is released in the Finally on every iteration,
                            ' including on Continue For.
                            If Not TypeOf ctl Is Access.TextBox AndAlso
                               Not TypeOf ctl Is Access.CheckBox Then
                                Continue For
                            End If

                            If Not ControlNames.Contains(ctl.Name) Then
                                Continue For
                            End If

                            Debug.WriteLine(ctl.Name)

                            counter += 1
                        Finally
                            ComObjectRelease(ctl)
                        End Try
                    Next

                    ' All 6 names must have been counted, or this form fails.
                    If Not ControlNames.Count = counter Then
                        Continue For
                    End If

                    Try
                        ' Looks the control up by name; Access measures Top in twips, so 345 is
                        ' the expected vertical position.
                        ctl = ctls("講座コード")

                        If Not ctl.Top = 345 Then
                            Continue For
                        End If

                    Finally
                        ComObjectRelease(ctl)
                    End Try

                    ' Reached only when every check has passed for this form.
                    result = True

                Finally
                    ComObjectRelease(ctls)
                    ComObjectRelease(fm)
                End Try
            Next

            Return result
        Finally
            ComObjectRelease(fms)
            ComObjectRelease(pj)
            ComObjectRelease(db)
            ' Closes the form without saving design changes, whether it was opened here or was
            ' already open.
            If WorkOfficeManager.IsLoadedForm(FormName) Then
                WorkOfficeManager.CloseForm(FormName, Access.AcCloseSave.acSaveNo)
            End If
        End Try
    End Function

End Class
