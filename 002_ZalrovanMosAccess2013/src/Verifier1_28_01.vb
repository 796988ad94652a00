' Opens FormName if needed and checks the footer section for a subform control named SubFormName
' whose Width equals MeanSubFormInnerFormWidth. In ReadOnly mode its Height, Top and Left must
' also equal fixed values. The footer children are walked in order, and a Label found among them
' turns the result to False. Section, children and subform objects are released in a nested
' Finally and the form objects in the outer one, and the form is then closed without saving.
' SaveInner saves the form design through WorkOfficeManager.DoCmdSave.
Imports Zalrovan.Mos.Core

Public Class Verifier1_28_01
    Inherits AbstractAccessVerifier

    Private Const FormName As String = "会議室予約画面"
    Private Const SubFormName As String = "会議室利用状況サブフォーム"
    Private Const MeanSubFormInnerFormWidth As Integer = 6803

    Public Sub New()
    End Sub

    Protected Overrides Sub SaveInner()
        WorkOfficeManager.DoCmdSave(Microsoft.Office.Interop.Access.AcObjectType.acForm, FormName)
    End Sub


    Protected Overrides Function VerifyInner() As Boolean

        If Not WorkOfficeManager.IsLoadedForm(FormName) Then
            WorkOfficeManager.OpenForm(FormName, Microsoft.Office.Interop.Access.AcFormView.acNormal)
        End If

        Dim objApp As Microsoft.Office.Interop.Access.Application = WorkOfficeManager.Application
        Dim objDB As Microsoft.Office.Interop.Access.Dao.Database = Nothing
        Dim objForms As Microsoft.Office.Interop.Access.Forms = Nothing

        Try
            objDB = objApp.CurrentDb()
            objForms = objApp.Forms()

            Dim result As Boolean = False

            For i As Integer = 0 To objForms.Count - 1
                Dim objForm As Microsoft.Office.Interop.Access.Form = Nothing
                Dim objControls As Microsoft.Office.Interop.Access.Controls = Nothing


                Try
                    objForm = objForms.Item(i)

                    If Not FormName.Equals(objForm.Name) Then Continue For

                    Dim objSFooter As Microsoft.Office.Interop.Access.Section = Nothing
                    Dim objChildren As Microsoft.Office.Interop.Access.Children = Nothing
                    Dim objCtrl As Microsoft.Office.Interop.Access.Control = Nothing
                    Dim objSForm As Microsoft.Office.Interop.Access.SubForm = Nothing
                    Dim objSFormCtrls As Microsoft.Office.Interop.Access.Controls = Nothing
                    Dim objSFormCtrl As Microsoft.Office.Interop.Access.Control = Nothing


                    Try
                        objSFooter = objForm.Section(Microsoft.Office.Interop.Access.AcSection.acFooter)
                        objChildren = objSFooter.Controls

                        Dim index As Integer = 0

                        For j As Integer = 0 To objChildren.Count - 1
                            ' The previous child is released before objCtrl is replaced; the
                            ' nested Finally releases the last one.
                            Access15Manager.ComObjectRelease(objCtrl)
                            objCtrl = objChildren.Item(j)
                            If TypeOf objCtrl Is Microsoft.Office.Interop.Access.SubForm Then
                                ' objSForm refers to the same child as objCtrl, so the SubForm
                                ' size and position can be read.
                                objSForm = objCtrl
                                ' A subform with another name ends the footer walk and leaves
                                ' result as it stood.
                                If Not SubFormName.Equals(objCtrl.Name) Then Exit For
                                ' A width mismatch skips this subform without touching result, and
                                ' the walk goes on to the remaining children.
                                If Not objSForm.Width = MeanSubFormInnerFormWidth Then Continue For
                                ' Height 1815, Top 566 and Left 566 are checked only in ReadOnly
                                ' mode. InputData and other modes need only the width to match.
                                If Me.Mode = Core.TestMode.ReadOnly Then
                                    If Not objSForm.Height = 1815 Then Continue For
                                    If Not objSForm.Top = 566 Then Continue For
                                    If Not objSForm.Left = 566 Then Continue For
                                End If
                                result = True

                            ElseIf TypeOf objCtrl Is Microsoft.Office.Interop.Access.Label Then
                                result = False
                                Exit For
                            End If
                        Next

                    Finally
                        Access15Manager.ComObjectRelease(objSFormCtrl)
                        objSFormCtrl = Nothing
                        Access15Manager.ComObjectRelease(objSFormCtrls)
                        objSFormCtrls = Nothing
                        Access15Manager.ComObjectRelease(objCtrl)
                        objCtrl = Nothing
                        Access15Manager.ComObjectRelease(objSForm)
                        objSForm = Nothing
                        Access15Manager.ComObjectRelease(objChildren)
                        objChildren = Nothing
                        Access15Manager.ComObjectRelease(objSFooter)
                        objSFooter = Nothing
                    End Try
                Finally
                    Access15Manager.ComObjectRelease(objControls)
                    objControls = Nothing
                    Access15Manager.ComObjectRelease(objForm)
                    objForm = Nothing
                End Try
            Next

            Return result
        Finally
            Access15Manager.ComObjectRelease(objForms)
            objForms = Nothing
            Access15Manager.ComObjectRelease(objDB)
            objDB = Nothing
            If WorkOfficeManager.IsLoadedForm(FormName) Then WorkOfficeManager.CloseForm(FormName, Microsoft.Office.Interop.Access.AcCloseSave.acSaveNo)
        End Try

    End Function

End Class
