' Checks that the form named by FormName has a navigation control at Left 360 and Top 330, and two
' navigation buttons with the two expected captions, the second directly after the first in the
' form's control collection. VerifyInner first confirms the form exists and opens it in preview
' through WorkOfficeManager. It then finds the form in the open Forms collection and walks its
' controls. The Finally block releases each COM reference and closes the form without saving.
' SaveInner saves the form's design through DoCmdSave.
Imports Microsoft.Office.Interop.Access
Imports Microsoft.Office.Interop.Access.Dao
Imports Zalrovan.Mos.Core

''' <summary>
''' 3-32-01 ナビゲーションコントロールとボタンの配置を確認する
''' </summary>
Public Class Verifier3_32_01
    Inherits AbstractAccessVerifier

    Private Const FormName As String = "売上管理ナビ"
    Private Const MeanNavigationButtonCaption1 As String = "受注一覧"
    Private Const MeanNavigationButtonCaption2 As String = "商品一覧"

    ''' <inheritdoc/>
    Protected Overrides Sub SaveInner()
        'オブジェクトデザインを保存
        WorkOfficeManager.DoCmdSave(AcObjectType.acForm, Me.FormName)
    End Sub

    ''' <summary>
    ''' Returns False when the form does not exist. Otherwise it returns IsMove0, which stays False
    ''' if no open form carries the expected name.
    ''' </summary>
    Protected Overrides Function VerifyInner() As Boolean

        '存在チェック
        If WorkOfficeManager.IsExistsForm(FormName) = False Then
            Return False
        End If

        'フォームを開く
        WorkOfficeManager.OpenForm(Me.FormName, AcFormView.acPreview)

        '作業開始------------------------------------------------------------------

        Dim objApp As Microsoft.Office.Interop.Access.Application = WorkOfficeManager.Application
        Dim objDb As Microsoft.Office.Interop.Access.Dao.Database = Nothing
        Dim objForms As Microsoft.Office.Interop.Access.Forms = Nothing
        Dim objForm As Microsoft.Office.Interop.Access.Form = Nothing
        Dim objControls As Controls = Nothing
        Dim objControl As Microsoft.Office.Interop.Access.Control = Nothing

        Try

            'オブジェクト取得
            objDb = objApp.CurrentDb()
            objForms = objApp.Forms

            Dim IsMove0 As Boolean = False
            ' Only the first open form whose Name equals FormName is judged. The Exit For after
            ' the control scan stops the search, so IsMove0 reflects that one form.
            For iIndex As Integer = 0 To objForms.Count - 1

                ' The reference from the previous pass is released before objForm is overwritten.
                ' The last form fetched is released in Finally.
                Access15Manager.ComObjectRelease(objForm)
                objForm = objForms.Item(iIndex)
                If FormName.Equals(objForm.Name) = False Then
                    Continue For
                End If

                objControls = objForm.Controls
                ' A value of -1 means that caption has not been seen yet. A later control with the
                ' same caption overwrites the index.
                Dim iNavigationButtonIndex1 As Integer = -1
                Dim iNavigationButtonIndex2 As Integer = -1
                Dim IsNavigationControlOK As Boolean = False

                ' The indices are positions in this collection, so the adjacency test below
                ' depends on the order in which Access returns the controls.
                For iIndex2 As Integer = 0 To objControls.Count - 1
                    Access15Manager.ComObjectRelease(objControl)
                    objControl = objControls.Item(iIndex2)

                    If TypeOf (objControl) Is NavigationControl Then

                        Dim objNavigationControl As NavigationControl = Nothing
                        Try
                            objNavigationControl = CType(objControl, NavigationControl)
                            'ナビゲーションコントロールコントロールが期待位置にある
                            If objNavigationControl.Left <> 360 Then
                                Continue For
                            End If
                            If objNavigationControl.Top <> 330 Then
                                Continue For
                            End If
                            IsNavigationControlOK = True
                        Finally
                            Access15Manager.ComObjectRelease(objNavigationControl)
                            objNavigationControl = Nothing
                        End Try

                    ElseIf TypeOf (objControl) Is NavigationButton Then
                        ' A navigation button whose caption matches neither expected caption is
                        ' ignored.
                        If MeanNavigationButtonCaption1.Equals(CObj(objControl).Caption) Then
                            iNavigationButtonIndex1 = iIndex2
                        ElseIf MeanNavigationButtonCaption2.Equals(CObj(objControl).Caption) Then
                            iNavigationButtonIndex2 = iIndex2
                        End If
                    End If
                Next

                ' Passes only when the control was in place, the first button was found, and the
                ' second sits at the next index. For example, indices 3 and 4 pass, 4 and 3 fail,
                ' and 3 with -1 fails because 3 is not -2.
                IsMove0 = IsNavigationControlOK AndAlso iNavigationButtonIndex1 >= 0 AndAlso (iNavigationButtonIndex1 = iNavigationButtonIndex2 - 1)
                Exit For

            Next

            '戻り値
            Return IsMove0


        Finally
            'オブジェクト解放
            Access15Manager.ComObjectRelease(objControls)
            objControls = Nothing

            Access15Manager.ComObjectRelease(objForm)
            objForm = Nothing

            Access15Manager.ComObjectRelease(objForms)
            objForms = Nothing

            Access15Manager.ComObjectRelease(objDb)
            objDb = Nothing

            'close without save
            WorkOfficeManager.CloseForm(Me.FormName, AcCloseSave.acSaveNo)

        End Try

    End Function

End Class
