' Opens FormName if needed and looks in its footer section for a subform control named
' SubFormName. That subform must hold the three names in SubFormControlNames in that order, none
' of the names in UnExpectedSubFormControlNames, and have LinkChildFields and LinkMasterFields
' both set to 使用日. The footer's children are walked one by one. Only SubForm controls are
' inspected, and the first one with another name ends the walk. Section, children, control and
' subform objects are released in a nested Finally and the form objects in the outer one, and the
' form is then closed without saving. SaveInner saves the form design through
' WorkOfficeManager.DoCmdSave.
Imports Zalrovan.Mos.Core

Public Class Verifier1_27_01
    Inherits AbstractAccessVerifier

    Private Const FormName As String = "会議室予約画面"
    Private Const SubFormName As String = "会議室利用状況サブフォーム"

    Public Sub New()
    End Sub

    Protected Overrides Sub SaveInner()
        WorkOfficeManager.DoCmdSave(Microsoft.Office.Interop.Access.AcObjectType.acForm, FormName)
    End Sub


    Private Shared ReadOnly SubFormControlNames As New List(Of String)({"会議室名", "部署名", "使用日"})

    Private Shared ReadOnly UnExpectedSubFormControlNames As New List(Of String)({"会議室NO", "予約日"})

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

                        Dim index As Integer

                        ' The previous child is released before the next one replaces objCtrl.
                        For j As Integer = 0 To objChildren.Count - 1
                            Access15Manager.ComObjectRelease(objCtrl)
                            objCtrl = objChildren.Item(j)
                            If TypeOf objCtrl Is Microsoft.Office.Interop.Access.SubForm Then
                                ' objSForm and objCtrl refer to the same child, so SubForm members
                                ' such as Controls and the link fields can be read.
                                objSForm = objCtrl
                                ' Exit For leaves the footer walk, not the form loop. A
                                ' differently named subform met before the expected one therefore
                                ' stops the search for this form.
                                If Not SubFormName.Equals(objCtrl.Name) Then Exit For
                                objSFormCtrls = objSForm.Controls

                                ' index counts how many expected names have matched so far, and it
                                ' restarts at zero for each subform.
                                index = 0

                                Dim hasUnExpected As Boolean = False
                                For c1index As Integer = 0 To objSFormCtrls.Count - 1
                                    Access15Manager.ComObjectRelease(objSFormCtrl)
                                    objSFormCtrl = objSFormCtrls(c1index)
                                    ' Controls with empty names are ignored. A control whose name
                                    ' is in UnExpectedSubFormControlNames fails the subform at
                                    ' once, wherever it appears.
                                    If (Not String.IsNullOrEmpty(objSFormCtrl.Name)) Then
                                        If (UnExpectedSubFormControlNames.Contains(objSFormCtrl.Name)) Then
                                            hasUnExpected = True
                                            Exit For
                                        End If
                                        If (SubFormControlNames.Count > index) Then
                                            ' Matching is in order: index advances only when the
                                            ' expected name at position index contains the
                                            ' control's name. The three names may be separated by
                                            ' other controls but not reordered. For example,
                                            ' controls 部署名, 会議室名, 使用日 leave index at 1.
                                            If (SubFormControlNames.Item(index).Contains(objSFormCtrl.Name)) Then
                                                index = index + 1
                                            End If
                                        End If
                                    End If
                                Next
                                ' Continue For here and on the next lines moves to the next footer
                                ' child, so a later subform with the same name can still set
                                ' result.
                                If (hasUnExpected) Then Continue For

                                If SubFormControlNames.Count <> index Then Continue For
                                ' Both link properties must be exactly the single field 使用日. A
                                ' list of fields or any other name fails.
                                If (Not "使用日".Equals(objSForm.LinkChildFields)) Then Continue For
                                If (Not "使用日".Equals(objSForm.LinkMasterFields)) Then Continue For
                                result = True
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
