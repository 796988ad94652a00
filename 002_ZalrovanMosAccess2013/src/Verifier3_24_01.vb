' Checks that on the form 顧客入力 a label captioned 区分 sits to the right of the control 顧客名 and above
' the control フリガナ. VerifyInner opens the form in design view when needed, finds it in
' Application.Forms and checks the detail section's control count against Mode. It then locates
' the label by caption and compares edges. COM objects are released in nested Finally blocks, and
' the form is closed without saving in every outcome. SaveInner saves the form via DoCmdSave.
Imports Microsoft.Office.Interop
Imports Zalrovan.Mos.Core
Imports System
Imports System.Linq

Public Class Verifier3_24_01
    Inherits AbstractAccessVerifier

    Private Const FormName As String = "顧客入力"
    ''' <summary>
    ''' Matched against label captions, not control names; the label's own name is then taken from
    ''' the match.
    ''' </summary>
    Private Const TargetControlCaption As String = "区分"
    Private Const LeftPointControlName As String = "顧客名"
    Private Const TopPointControlName As String = "フリガナ"

    Protected Overrides Sub SaveInner()
        WorkOfficeManager.DoCmdSave(Microsoft.Office.Interop.Access.AcObjectType.acForm, FormName)
    End Sub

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
                        ' Simple mode needs exactly 14 controls; other modes accept 12, 14 or 16.
                        If cs.Count <> 14 Then
                            Continue For
                        End If
                    Else
                        If cs.Count <> 12 _
                        AndAlso cs.Count <> 14 _
                        AndAlso cs.Count <> 16 Then
                            Continue For
                        End If
                    End If

                    '集計対象のラベル
                    Dim corresponding As Microsoft.Office.Interop.Access.Control = Nothing
                    'コントロール（上）
                    Dim topPoint As Microsoft.Office.Interop.Access.Control = Nothing
                    'コントロール（左）
                    Dim leftPoint As Microsoft.Office.Interop.Access.Control = Nothing

                    Try
                        Dim controlName As String = String.Empty

                        'コントロール中に必要なコントロールがあるか
                        For c As Integer = 0 To cs.Count - 1
                            Dim ctr As Microsoft.Office.Interop.Access.Control = Nothing
                            Try
                                ctr = cs(c)
                                ' Only labels are considered; the first label whose caption equals
                                ' 区分 is used.
                                If Not TypeOf ctr Is Microsoft.Office.Interop.Access.Label Then
                                    Continue For
                                End If
                                If TargetControlCaption.Equals(ctr.Caption) Then
                                    ' Only the name is kept, because ctr is released in Finally as
                                    ' the loop exits; the control is fetched again by name below.
                                    controlName = ctr.Name
                                    Exit For
                                End If
                            Finally
                                Access15Manager.ComObjectRelease(ctr)
                            End Try
                        Next

                        ' Without a label captioned 区分 this form fails; the enclosing Finally
                        ' blocks still release what was taken.
                        If String.IsNullOrEmpty(controlName) Then
                            Continue For
                        End If

                        corresponding = cs(controlName)
                        topPoint = cs(TopPointControlName)
                        leftPoint = cs(LeftPointControlName)
                        'コントロールの位置が正しくない
                        If Not (leftPoint.Left + leftPoint.Width < corresponding.Left) Then
                            Continue For
                        End If
                        'コントロールの位置が正しくない
                        If Not (corresponding.Top + corresponding.Height < topPoint.top) Then
                            ' Reached when the label's bottom edge, Top + Height, is not strictly
                            ' above フリガナ's Top: e.g. Top 500 and Height 300 give 800, so フリガナ
                            ' needs a Top over 800.
                            Continue For
                        End If
                    Finally
                        ' Released whether the position checks pass or fail, before the section
                        ' and form are released below.
                        Access15Manager.ComObjectRelease(leftPoint)
                        Access15Manager.ComObjectRelease(topPoint)
                        Access15Manager.ComObjectRelease(corresponding)
                    End Try

                    ' Reached only when both position checks pass.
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
            ' Closed with acSaveNo after the check, so opening it in design view leaves no
            ' changes.
            WorkOfficeManager.CloseForm(FormName, Microsoft.Office.Interop.Access.AcCloseSave.acSaveNo)
        End Try
    End Function

End Class
