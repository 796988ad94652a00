' Opens the form FormName if it is not already loaded, then checks its design among Access's open
' forms. The control count must suit the test mode, all five names in ControlNames must be
' present, and the control named 予約日 must have a Top of exactly 2325. Only the open form whose
' name equals FormName can set result to True. COM objects are released in Finally blocks in
' reverse order of use, and the form is closed without saving on every exit path. SaveInner saves
' the form design through WorkOfficeManager.DoCmdSave.
Imports Zalrovan.Mos.Core

Public Class Verifier1_24_01
    Inherits AbstractAccessVerifier

    Private Const FormName As String = "会議室予約画面"

    Public Sub New()
    End Sub

    Protected Overrides Sub SaveInner()
        WorkOfficeManager.DoCmdSave(Microsoft.Office.Interop.Access.AcObjectType.acForm, FormName)
    End Sub


    Private Shared ReadOnly ControlNames As New List(Of String)({"予約NO", "会議室NO", "社員ID", "使用日", "予約日"})

    Protected Overrides Function VerifyInner() As Boolean

        If Not WorkOfficeManager.IsLoadedForm(FormName) Then
            WorkOfficeManager.OpenForm(FormName, Microsoft.Office.Interop.Access.AcFormView.acNormal)
        End If

        Dim objApp As Microsoft.Office.Interop.Access.Application = WorkOfficeManager.Application
        Dim objDB As Microsoft.Office.Interop.Access.Dao.Database = Nothing
        Dim objCP As Microsoft.Office.Interop.Access.CurrentProject = Nothing
        Dim objForms As Microsoft.Office.Interop.Access.Forms = Nothing

        Try
            objDB = objApp.CurrentDb()
            objCP = objApp.CurrentProject()
            objForms = objApp.Forms()

            Dim result As Boolean = False

            For i As Integer = 0 To objForms.Count - 1
                Dim objForm As Microsoft.Office.Interop.Access.Form = Nothing
                Dim objControls As Microsoft.Office.Interop.Access.Controls = Nothing

                Try
                    objForm = objForms.Item(i)

                    If Not FormName.Equals(objForm.Name) Then Continue For

                    objControls = objForm.Controls

                    ' ReadOnly mode needs exactly 12 controls and InputData mode accepts 12 or 13.
                    ' Any other mode skips the count check.
                    If Me.Mode = Core.TestMode.ReadOnly Then
                        If objControls.Count <> 12 Then Continue For
                    ElseIf Me.Mode = Core.TestMode.InputData Then
                        If objControls.Count <> 12 AndAlso objControls.Count <> 13 Then Continue For
                    End If

                    Dim fc As Integer = 0
                    Dim objControl As Microsoft.Office.Interop.Access.Control = Nothing

                    ' fc counts the controls whose name is in ControlNames. The Continue For
                    ' inside the Try still runs the Finally, so a control that is not counted is
                    ' still released, and the fc += 1 step is skipped.
                    For j As Integer = 0 To objControls.Count - 1
                        Try
                            objControl = objControls.Item(j)
                            If Not ControlNames.Contains(objControl.Name) Then Continue For
                        Finally
                            Access15Manager.ComObjectRelease(objControl)
                            objControl = Nothing
                        End Try
                        fc += 1
                    Next

                    ' With five expected names, fc must reach exactly 5, so a form missing any of
                    ' them fails here.
                    If ControlNames.Count <> fc Then Continue For

                    Try
                        ' The control is looked up by name through the Controls default indexer,
                        ' and its Top is then compared for exact equality.
                        objControl = objControls("予約日")
                        If Not objControl.Top = 2325 Then Continue For
                    Finally
                        Access15Manager.ComObjectRelease(objControl)
                        objControl = Nothing
                    End Try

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
            Access15Manager.ComObjectRelease(objCP)
            objCP = Nothing
            Access15Manager.ComObjectRelease(objDB)
            objDB = Nothing
            ' Closing with acSaveNo discards any change made while the form was open for the
            ' check, whether the check passed or threw.
            If WorkOfficeManager.IsLoadedForm(FormName) Then WorkOfficeManager.CloseForm(FormName, Microsoft.Office.Interop.Access.AcCloseSave.acSaveNo)
        End Try

    End Function

End Class
