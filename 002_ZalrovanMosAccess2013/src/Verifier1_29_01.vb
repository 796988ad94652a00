' Checks that the form FormName has its OrderBy property set to the value in MeanOrderByList. The
' form must appear in WorkOfficeManager.LastStatus.OpenedFormNames. It is then closed without
' saving and reopened in Design view before the open forms are scanned, and it is closed again
' without saving at the end. SaveInner does nothing.
Imports Zalrovan.Mos.Core

Public Class Verifier1_29_01
    Inherits AbstractAccessVerifier

    Private Const FormName As String = "会議室予約画面"

    Public Sub New()
        ' The list has one entry, so List.Contains below is an exact, case-sensitive string match
        ' against OrderBy.
        MeanOrderByList = New List(Of String)({"[会議室予約].[使用日]"})
    End Sub

    Protected Overrides Sub SaveInner()
    End Sub

    Private MeanOrderByList As List(Of String)

    Protected Overrides Function VerifyInner() As Boolean

        ' A form not listed as opened fails at once, before any Access object is read.
        If Not WorkOfficeManager.LastStatus.OpenedFormNames.Contains(FormName) Then
            Return False
        End If
        ' Closing with acSaveNo drops any unsaved change, so the OrderBy read below comes from the
        ' form reopened in Design view.
        WorkOfficeManager.CloseForm(FormName, Microsoft.Office.Interop.Access.AcCloseSave.acSaveNo)
        WorkOfficeManager.OpenForm(FormName, Microsoft.Office.Interop.Access.AcFormView.acDesign)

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

                    ' Only the form with this exact OrderBy sets result, and other open forms
                    ' leave it untouched.
                    If Not MeanOrderByList.Contains(objForm.OrderBy) Then Continue For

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
