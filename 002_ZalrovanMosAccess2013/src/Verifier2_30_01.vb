' Verifies that the footer section of the named form holds exactly two controls. Each must be
' either a combo box with the expected row source and LimitToList on, or a label with the expected
' caption. SaveInner saves the form. VerifyInner opens the form in normal view if it is not
' loaded, finds it by name in the Forms collection and checks only the footer. COM objects are
' released in Finally blocks, and the form is closed without saving at the end.
Imports Microsoft.Office.Interop

Imports Zalrovan.Mos.Core


Public Class Verifier2_30_01
	Inherits AbstractAccessVerifier

    Private Const FormName As String = "講座入力"
    Private Const MeanName As String = "区分選択"
    Private Const MeanRowSource As String = "講座区分"

	Public Sub New()

	End Sub

    Protected Overrides Sub SaveInner()
        WorkOfficeManager.DoCmdSave(Microsoft.Office.Interop.Access.AcObjectType.acForm, FormName)
    End Sub

    Protected Overrides Function VerifyInner() As Boolean
        If (WorkOfficeManager.IsExistsForm(FormName) = False) Then
            Return False
        End If

        If (WorkOfficeManager.IsLoadedForm(FormName) = False) Then
            WorkOfficeManager.OpenForm(FormName, Microsoft.Office.Interop.Access.AcFormView.acNormal)
        End If

        Dim app As Microsoft.Office.Interop.Access.Application = WorkOfficeManager.Application

        Dim db As Microsoft.Office.Interop.Access.Dao.Database = Nothing
        Dim currentProject As Microsoft.Office.Interop.Access.CurrentProject = Nothing
        Dim forms As Microsoft.Office.Interop.Access.Forms = Nothing

        Try

            db = app.CurrentDb()
            currentProject = app.CurrentProject
            forms = app.Forms
            Dim tf As Boolean = False

            For i As Integer = 0 To forms.Count - 1

                Dim iForm As Microsoft.Office.Interop.Access.Form = Nothing
                Dim section As Microsoft.Office.Interop.Access.Section = Nothing
                Dim children As Microsoft.Office.Interop.Access.Children = Nothing
                Try
                    iForm = forms(i)

                    If (FormName.Equals(iForm.Name) = False) Then
                        Continue For
                    End If

                    ' Only the form footer is inspected, so controls in other sections do not
                    ' affect the result.
                    section = iForm(Microsoft.Office.Interop.Access.AcSection.acFooter)
                    children = section.Controls

                    ' A footer with any number of controls other than two fails this form at once.
                    If (children.Count <> 2) Then
                        Continue For

                    End If

                    Dim combobox As Microsoft.Office.Interop.Access.Control = Nothing
                    Dim count As Integer = 0
                    ' count rises once for each control that passes the checks for its kind. A
                    ' control of any other type adds nothing.
                    For j As Integer = 0 To children.Count - 1

                        Try
                            combobox = children(j)
                            If (TypeOf combobox Is Microsoft.Office.Interop.Access.ComboBox) Then
                                Dim rowSource As String = combobox.Properties("RowSource").Value
                                ' Trim means leading or trailing spaces in the row source do not
                                ' matter; apart from that the comparison is exact.
                                If (MeanRowSource.Equals(rowSource.Trim())) Then
                                    ' LimitToList must be on. A combo box with the right row
                                    ' source but LimitToList off adds nothing.
                                    Dim limitToList As Boolean = combobox.Properties("LimitToList").Value
                                    If (limitToList = True) Then
                                        count = count + 1
                                    Else

                                    End If
                                Else
                                End If

                            ElseIf (TypeOf combobox Is Microsoft.Office.Interop.Access.Label) Then
                                If (MeanName.Equals(combobox.Properties("Caption").Value) = True) Then
                                    count = count + 1
                                Else

                                End If
                            End If

                        Finally

                            ' The control is released on every pass, including passes where it
                            ' matched neither kind.
                            Access15Manager.ComObjectRelease(combobox)
                            combobox = Nothing

                        End Try


                    Next j


                    ' Every footer control must match. If the combo box passes but the label
                    ' caption differs, count is 1 against a Count of 2, and the result is false.
                    tf = (children.Count = count)

                Finally
                    Access15Manager.ComObjectRelease(children)
                    children = Nothing
                    Access15Manager.ComObjectRelease(iForm)
                    iForm = Nothing
                End Try

            Next

            Return tf

        Finally
            ' This Finally block closes the form without saving on every exit, including
            ' exceptions, and it does not first check that the form is still loaded.
            Access15Manager.ComObjectRelease(forms)
            forms = Nothing
            Access15Manager.ComObjectRelease(currentProject)
            currentProject = Nothing
            Access15Manager.ComObjectRelease(db)
            db = Nothing

            ' 閉じる
            WorkOfficeManager.CloseForm(FormName, Microsoft.Office.Interop.Access.AcCloseSave.acSaveNo)

        End Try

    End Function


End Class
