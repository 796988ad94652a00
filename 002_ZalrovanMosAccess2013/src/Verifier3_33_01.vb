' Checks that the header section of the form named by FormName holds exactly two controls, and
' that the second is a label whose caption equals MeanLabelText. VerifyInner requires the form to
' exist and not already be open. It then opens the form in preview, finds it in the open Forms
' collection, and inspects its header. The Finally block releases the COM references and closes
' the form without saving.
Imports Microsoft.Office.Interop.Access
Imports Microsoft.Office.Interop.Access.Dao
Imports Zalrovan.Mos.Core

''' <summary>
''' 3-33-01 ヘッダー／フッターを設定する
''' </summary>
Public Class Verifier3_33_01
    Inherits AbstractAccessVerifier

    Private Const FormName As String = "売上管理ナビ"
    Private Const MeanLabelText As String = "売上管理メニュー"

    ''' <inheritdoc/>
    Protected Overrides Sub SaveInner()
        'do nothing
    End Sub

    ''' <inheritdoc/>
    Protected Overrides Function VerifyInner() As Boolean

        '存在チェック
        If WorkOfficeManager.IsExistsForm(FormName) = False Then
            Return False
        End If

        '読込チェック
        If WorkOfficeManager.IsLoadedForm(FormName) = True Then
            Return False
        End If

        'フォームを開く
        WorkOfficeManager.OpenForm(Me.FormName, AcFormView.acPreview)

        '作業開始------------------------------------------------------------------

        Dim objApp As Microsoft.Office.Interop.Access.Application = WorkOfficeManager.Application
        Dim objDb As Microsoft.Office.Interop.Access.Dao.Database = Nothing
        Dim objForms As Microsoft.Office.Interop.Access.Forms = Nothing
        Dim objForm As Microsoft.Office.Interop.Access.Form = Nothing
        Dim objSection As Microsoft.Office.Interop.Access.Section = Nothing
        Dim objChildren As Microsoft.Office.Interop.Access.Children = Nothing
        Dim objControl As Microsoft.Office.Interop.Access.Control = Nothing

        Try

            'オブジェクト取得
            objDb = objApp.CurrentDb()
            objForms = objApp.Forms()

            Dim IsMove0 As Boolean = False
            ' A form that fails any header test continues to the next open form. IsMove0 is set
            ' only for a form that passes all of them.
            For iIndex As Integer = 0 To objForms.Count - 1

                Access15Manager.ComObjectRelease(objForm)
                objForm = objForms.Item(iIndex)
                If Not Me.FormName.Equals(objForm.Name) Then Continue For

                ' The form's default member is indexed with AcSection.acHeader to reach the header
                ' section, whose Controls collection is then counted.
                objSection = objForm(AcSection.acHeader)
                objChildren = objSection.Controls

                'ヘッダーには２つしかコントロールがない
                If 2 <> objChildren.Count Then Continue For

                'ヘッダーの二つ目はラベル
                Dim oLabel As Microsoft.Office.Interop.Access.Label = objChildren.Item(1)

                'そのテキストが目的のテキストである
                If Not MeanLabelText.Equals(oLabel.Caption) Then Continue For

                'もし期待するパラメータ含めてtrueと仮定
                IsMove0 = True
                Exit For

            Next

            '戻り値
            Return IsMove0


        Finally
            'オブジェクト解放
            Access15Manager.ComObjectRelease(objChildren)
            objChildren = Nothing

            Access15Manager.ComObjectRelease(objSection)
            objSection = Nothing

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
