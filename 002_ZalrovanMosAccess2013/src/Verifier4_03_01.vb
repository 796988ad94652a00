' Checks that the table named by TableName is a linked table whose connect string ends with
' FileName and whose Description property equals MeanDescription. Every read goes through the DAO
' TableDefs of the current database, and the definition objects are released in Finally.
Imports Microsoft.Office.Interop.Access
Imports Microsoft.Office.Interop.Access.Dao
Imports Zalrovan.Mos.Core

''' <summary>
''' 4-3-1 外部データにあるテーブルをリンクする
''' </summary>
Public Class Verifier4_03_01
    Inherits AbstractAccessVerifier

    Private Const TableName As String = "添乗員"
    Private Const FileName As String = "添乗員管理.accdb"
    Private Const MeanDescription As String = "添乗員管理データベースのリンクテーブル"

    ''' <inheritdoc/>
    Protected Overrides Sub SaveInner()
        'do nothing
    End Sub

    ''' <inheritdoc/>
    Protected Overrides Function VerifyInner() As Boolean

        'アプリケーションを取得
        Dim objApp As Microsoft.Office.Interop.Access.Application = WorkOfficeManager.Application

        'オブジェクト定義
        Dim objDb As Microsoft.Office.Interop.Access.Dao.Database = Nothing
        Dim objTableDefs As Microsoft.Office.Interop.Access.Dao.TableDefs = Nothing
        Dim objTableDef As Microsoft.Office.Interop.Access.Dao.TableDef = Nothing
        Dim objProperties As Microsoft.Office.Interop.Access.Dao.Properties = Nothing
        Dim objProperty As Microsoft.Office.Interop.Access.Dao.Property = Nothing

        Try

            objDb = objApp.CurrentDb()
            If WorkOfficeManager.IsExistsTable(TableName) = False Then
                Return False
            End If

            objTableDefs = objDb.TableDefs
            objTableDef = objTableDefs(TableName)

            'リンク元テーブルの確認
            If objTableDef.Connect.EndsWith(FileName) = False Then
                Return False
            End If

            'テーブルのプロパティ
            objProperties = objTableDef.Properties
            ' DAO raises an error when the Description property is absent, so a table with no
            ' description throws here rather than returning False.
            objProperty = objProperties.Item("Description")

            'テーブルの説明プロパティの値が期待値か
            Dim strDescriptionPropertyValue As String = objProperty.Value.ToString

            If MeanDescription.Equals(strDescriptionPropertyValue) = False Then
                Return False
            End If

            Return True

        Finally
            'オブジェクト解放
            Access15Manager.ComObjectRelease(objTableDef)
            objTableDef = Nothing

            Access15Manager.ComObjectRelease(objTableDefs)
            objTableDefs = Nothing

            Access15Manager.ComObjectRelease(objDb)
            objDb = Nothing
        End Try

    End Function

End Class
