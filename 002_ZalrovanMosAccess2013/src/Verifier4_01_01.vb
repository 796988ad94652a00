' Passes when the current database is the file MeanFileName in the user's Personal folder, opened
' exclusively and not read-only, with each condition checked in turn through WorkOfficeManager.
Imports System.IO
Imports Microsoft.Office.Interop.Access
Imports Zalrovan.Mos.Core

''' <summary>
''' 4-1-1 新しいDBファイルを作成する
''' </summary>
Public Class Verifier4_01_01
    Inherits AbstractAccessVerifier

    Private Const MeanFileName As String = "ツアー管理.accdb"

    ''' <inheritdoc/>
    Protected Overrides Sub SaveInner()
        'do nothing
    End Sub

    ''' <inheritdoc/>
    Protected Overrides Function VerifyInner() As Boolean

        'チェック対象とするカレントデータベースのファイルを取得
        Dim strTargetFile As String = WorkOfficeManager.TargetFile.FullName

        '本来存在することが期待されるファイルのファイル名
        ' パスにマイドキュメントを設定
        Dim expectedFilePath As String = Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal), MeanFileName)

        Dim fiTargetFile As New FileInfo(strTargetFile)
        Dim fiExpectedFile As New FileInfo(expectedFilePath)

        'フルパス比較
        If fiTargetFile.FullName.Equals(fiExpectedFile.FullName) = False Then
            Return False
        End If

        'カレントデータベースは排他モードであること
        If WorkOfficeManager.IsCurrentDBExclusive() = False Then
            Return False
        End If

        'カレントデータベースは読み取り専用でないこと
        If WorkOfficeManager.IsReadonly() = True Then
            Return False
        End If

        Return True

    End Function

End Class
