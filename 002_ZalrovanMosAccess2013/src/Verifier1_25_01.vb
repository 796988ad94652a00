' Opens FormName if needed and checks three things on it. Its header section's BackColor must
' equal MeanBackColor, its control count must suit the test mode, and exactly one Label must carry
' the caption MeanTitle at a Top of 60. The open forms are scanned, and only the one named
' FormName is examined. Every Access COM object is released in Finally blocks, and the form is
' closed without saving on the way out. SaveInner saves the form design through
' WorkOfficeManager.DoCmdSave.
Imports Zalrovan.Mos.Core

Public Class Verifier1_25_01
    Inherits AbstractAccessVerifier

    Private Const FormName As String = "会議室予約画面"
    Private Const MeanBackColor As Integer = 13431551
    Private Const MeanTitle As String = "会議室予約入力"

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

                    ' The header color is read straight off the Section object. A mismatch moves
                    ' on to the next open form and leaves result unchanged.
                    Dim color As Integer = objForm.Section(Microsoft.Office.Interop.Access.AcSection.acHeader).BackColor
                    If color <> MeanBackColor Then Continue For

                    objControls = objForm.Controls

                    ' This uses the same count rule as the control-list check: 12 in ReadOnly
                    ' mode, 12 or 13 in InputData mode, and no check in other modes.
                    If Me.Mode = Core.TestMode.ReadOnly Then
                        If objControls.Count <> 12 Then Continue For
                    ElseIf Me.Mode = Core.TestMode.InputData Then
                        If objControls.Count <> 12 AndAlso objControls.Count <> 13 Then Continue For
                    End If

                    Dim fc As Integer = 0
                    Dim objControl As Microsoft.Office.Interop.Access.Control = Nothing


                    For j As Integer = 0 To objControls.Count - 1
                        Try
                            objControl = objControls.Item(j)
                            ' Each failed test uses Continue For. That still runs the Finally that
                            ' releases the control but skips fc += 1, so fc counts only Labels
                            ' that pass all three tests.
                            If Not TypeOf objControl Is Microsoft.Office.Interop.Access.Label Then Continue For
                            If Not MeanTitle.Equals(objControl.Caption) Then Continue For
                            If Not objControl.Top = 60 Then Continue For
                        Finally
                            Access15Manager.ComObjectRelease(objControl)
                            objControl = Nothing
                        End Try
                        fc += 1
                    Next

                    ' Exactly one match is required. Two Labels with the title at Top 60 give fc =
                    ' 2 and False, and so does having none.
                    result = fc = 1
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
            If WorkOfficeManager.IsLoadedForm(FormName) Then WorkOfficeManager.CloseForm(FormName, Microsoft.Office.Interop.Access.AcCloseSave.acSaveNo)
        End Try

    End Function

End Class
