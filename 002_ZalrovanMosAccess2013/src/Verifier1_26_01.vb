' Opens FormName if it is not loaded and checks that the footer section's Height equals MeanHeight
' exactly. Only the open form named FormName can set result. The Access objects are released in
' Finally blocks, and the form is closed without saving whether the check passes or throws.
' SaveInner saves the form design through WorkOfficeManager.DoCmdSave.
Imports Zalrovan.Mos.Core

Public Class Verifier1_26_01
    Inherits AbstractAccessVerifier

    Private Const FormName As String = "会議室予約画面"
    Private Const MeanHeight As Integer = 2835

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

            ' Forms are matched by name, so other open forms leave result untouched.
            For i As Integer = 0 To objForms.Count - 1
                Dim objForm As Microsoft.Office.Interop.Access.Form = Nothing
                Dim objControls As Microsoft.Office.Interop.Access.Controls = Nothing

                Try
                    objForm = objForms.Item(i)

                    If Not FormName.Equals(objForm.Name) Then Continue For

                    ' Equality is exact, so a footer that is one unit taller or shorter than
                    ' MeanHeight fails.
                    If Not objForm.Section(Microsoft.Office.Interop.Access.AcSection.acFooter).Height = MeanHeight Then Continue For

                    result = True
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
