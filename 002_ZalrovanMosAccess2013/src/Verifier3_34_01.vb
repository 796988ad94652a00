' Checks three database-level settings. The StartUpForm database property must name FormName, and
' the Remove Personal Information option must be off. If both hold, the result is the value of the
' Auto Compact option. Only the DAO database object is released here. SaveInner does nothing.
Imports Microsoft.Office.Interop.Access
Imports Microsoft.Office.Interop.Access.Dao
Imports Zalrovan.Mos.Core

''' <summary>
''' 3-34-01 現在のデータベースの前面に表示されるオブジェクトの設定を管理する
''' </summary>
Public Class Verifier3_34_01
    Inherits AbstractAccessVerifier

    Private Const FormName As String = "売上管理ナビ"
    Private Const StarupFormPropertyName As String = "StartUpForm"
    Private Const AutoCompactOptionName As String = "Auto Compact"
    Private Const RemovePersonalInformationOptionName As String = "Remove Personal Information"

    ''' <inheritdoc/>
    Protected Overrides Sub SaveInner()
        'do nothing
    End Sub

    ''' <inheritdoc/>
    Protected Overrides Function VerifyInner() As Boolean

        'アプリケーションを取得
        Dim objApp As Microsoft.Office.Interop.Access.Application = WorkOfficeManager.Application

        '起動時に表示するフォームを取得
        Dim objDb As Microsoft.Office.Interop.Access.Dao.Database = Nothing
        Dim objDbProps As Microsoft.Office.Interop.Access.Dao.Properties = Nothing
        Dim strStartUpForm As String = String.Empty
        Dim blnAutoCompact As Boolean
        Dim blnRemovePersonalInformation As Boolean
        Try
            objDb = objApp.CurrentDb()
            objDbProps = objDb.Properties()
            ' DAO raises an error when a named property does not exist, so a database without a
            ' startup form throws here. The Finally still releases objDb.
            strStartUpForm = CType(objDbProps(StarupFormPropertyName).Value, String)
        Finally
            Access15Manager.ComObjectRelease(objDb)
            objDb = Nothing
        End Try

        '起動時に表示するフォームが異なる場合falseを返す
        If FormName.Equals(strStartUpForm) = False Then
            Return False
        End If

        '閉じるときに最適化するオプションを取得
        blnAutoCompact = CType(objApp.GetOption(AutoCompactOptionName), Boolean)

        '個人情報を削除するオプションがセットされている場合falseを返す
        blnRemovePersonalInformation = CType(objApp.GetOption(RemovePersonalInformationOptionName), Boolean)
        ' This runs before the Auto Compact value is returned, so compact-on-close alone cannot
        ' pass while personal-information removal is also on.
        If blnRemovePersonalInformation = True Then
            Return False
        End If

        'オブジェクト解放
        objApp = Nothing

        ' Given the earlier checks passed, the result is True only when Auto Compact is set.
        Return blnAutoCompact

    End Function


End Class
