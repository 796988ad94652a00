' Checks the form 顧客入力. Its detail section must hold a set number of controls, the text boxes
' named in ControlNames must be present, and 顧客ID must sit at Top 342. VerifyInner opens the form
' in design view if it is not loaded, finds it in Application.Forms and counts matching text
' boxes. Under TestMode.Simple it requires one control count and all six names; other modes accept
' more counts. COM objects are released in nested Finally blocks, and the form is closed without
' saving however the check ends.
Imports Microsoft.Office.Interop
Imports Zalrovan.Mos.Core
Imports System
Imports System.Collections.Generic
Imports System.Diagnostics
Imports System.Linq

Public Class Verifier3_23_01
    Inherits AbstractAccessVerifier

    Private Const FormName As String = "顧客入力"

    Protected Overrides Sub SaveInner()
        WorkOfficeManager.DoCmdSave(Microsoft.Office.Interop.Access.AcObjectType.acForm, FormName)
    End Sub

    ''' <summary>
    ''' Required text box names; the first, 顧客ID, must be among those found and is the one whose
    ''' position is checked.
    ''' </summary>
    Private Shared ReadOnly ControlNames As List(Of String) = New List(Of String) _
      From {"顧客ID", "顧客名", "フリガナ", "郵便番号", "住所", "TEL"}
    Protected Overrides Function VerifyInner() As Boolean
        If Not WorkOfficeManager.IsExistsForm(FormName) Then
            Return False
        End If
        If Not WorkOfficeManager.IsLoadedForm(FormName) Then
            WorkOfficeManager.OpenForm(FormName, Microsoft.Office.Interop.Access.AcFormView.acDesign)
        End If

        Dim ca As Microsoft.Office.Interop.Access.Application _
            = WorkOfficeManager.Application
        Dim acd As Microsoft.Office.Interop.Access.Dao.Database = Nothing
        Dim acp As Microsoft.Office.Interop.Access.CurrentProject _
            = Nothing
        Dim fs As Microsoft.Office.Interop.Access.Forms = Nothing
        Try
            'フォームをデザインビューで開く
            acd = ca.CurrentDb()
            acp = ca.CurrentProject
            fs = ca.Forms
            Dim Verifiered As Boolean = False
            ' Forms holds the open forms, so the form opened above is found here; other forms are
            ' skipped.
            For i As Integer = 0 To fs.Count - 1
                Dim f As Microsoft.Office.Interop.Access.Form = Nothing
                Dim sc As Microsoft.Office.Interop.Access.Section = Nothing
                Dim cs As Microsoft.Office.Interop.Access.Children = Nothing
                Try
                    f = fs(i)
                    If Not FormName.Equals(f.Name) Then
                        Continue For
                    End If
                    sc = f(Microsoft.Office.Interop.Access.AcSection.acDetail)
                    cs = sc.Controls
                    'コントロールの数が正しくない
                    If Mode = TestMode.Simple Then
                        ' Simple mode needs exactly 12 controls in the detail section; other modes
                        ' accept 12 or 14.
                        If cs.Count <> 12 Then
                            Continue For
                        End If
                    Else
                        If cs.Count <> 12 _
                        AndAlso cs.Count <> 14 Then
                            Continue For
                        End If
                    End If
                    'コントロール中に必要なコントロールがあるか
                    Dim foundCount As Integer = 0
                    Dim firstFound As Boolean = False
                    For c As Integer = 0 To cs.Count - 1
                        Dim ctr As Microsoft.Office.Interop.Access.Control = Nothing
                        Try
                            ctr = cs(c)
                            ' Only text boxes count; a label with a matching name is ignored.
                            If Not TypeOf ctr Is Microsoft.Office.Interop.Access.TextBox Then
                                Continue For
                            End If
                            If Not ControlNames.Contains(ctr.Name) Then
                                Continue For
                            End If
                            Debug.WriteLine(ctr.Name)
                            If ctr.Name = ControlNames.First() Then
                                firstFound = True
                            End If
                            foundCount += 1
                        Finally
                            Access15Manager.ComObjectRelease(ctr)
                        End Try
                    Next
                    If Mode = TestMode.Simple Then
                        ' Simple mode needs all 6 names. Other modes also pass with 5, e.g. 14
                        ' controls with 5 matching text boxes, provided 顧客ID is one of them.
                        If foundCount <> ControlNames.Count Then
                            Continue For
                        End If
                    Else
                        If foundCount <> ControlNames.Count _
                        AndAlso foundCount <> ControlNames.Count - 1 Then
                            Continue For
                        End If
                    End If
                    If Not firstFound Then
                        Continue For
                    End If
                    Dim fct As Microsoft.Office.Interop.Access.Control = Nothing
                    Try
                        ' Looks up 顧客ID by name and requires its Top to be exactly 342; any other
                        ' value moves on to the next form with the result still False.
                        fct = cs(ControlNames.First())
                        'コントロールの位置が正しくない
                        If Not (fct.Top = 342) Then
                            Continue For
                        End If
                    Finally
                        Access15Manager.ComObjectRelease(fct)
                    End Try
                    Verifiered = True
                Finally
                    Access15Manager.ComObjectRelease(cs)
                    Access15Manager.ComObjectRelease(sc)
                    Access15Manager.ComObjectRelease(f)
                End Try
            Next
            Return Verifiered
        Finally
            Access15Manager.ComObjectRelease(fs)
            Access15Manager.ComObjectRelease(acp)
            Access15Manager.ComObjectRelease(acd)
            ' Closed with acSaveNo, so the design-view inspection leaves the form unchanged.
            WorkOfficeManager.CloseForm(FormName, Microsoft.Office.Interop.Access.AcCloseSave.acSaveNo)
        End Try
    End Function

End Class
