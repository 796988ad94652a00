' Passes only when Access's "Remove Personal Information" option reads as True. SaveInner does
' nothing, and the option value is converted with CType, so a value that cannot become Boolean
' throws instead of failing quietly.
Imports Zalrovan.Mos.Core
Imports Microsoft.Office.Interop

#Region "問題2-2-1:データベース・プロパティの編集"

Public Class Verifier2_02_01
    Inherits AbstractAccessVerifier


#Region "Save/Verify"

    '-----データファイルの保存=定義ファイルの更新　
    Protected Overrides Sub SaveInner()
        '処理なし
    End Sub

    Protected Overrides Function VerifyInner() As Boolean
        Dim app = Me.WorkOfficeManager.Application

        '-----個人情報連絡先を削除するオプション：True
        Dim ret As Boolean = CType(app.GetOption("Remove Personal Information"), Boolean)
        app = Nothing
        Return ret

    End Function

#End Region

End Class

#End Region
