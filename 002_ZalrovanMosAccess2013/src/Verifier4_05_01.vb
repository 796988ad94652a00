' Checks the field named by FieldName in the table named by TableName. VerifyInner requires the
' field's Caption to equal FieldTitle. VerifyInnerMistake requires a Size equal to FieldSize, with
' no Format, InputMask, default value, validation rule or validation text. Both methods read the
' field through the current database's DAO TableDefs and release each COM reference in Finally.
' SaveInner saves the table design through DoCmdSave.
Imports Microsoft.Office.Interop.Access
Imports Microsoft.Office.Interop.Access.Dao
Imports Zalrovan.Mos.Core

''' <summary>
''' 4-5-1 テーブルのデータタイプ設定を行う
''' </summary>
Public Class Verifier4_05_01
    Inherits AbstractAccessVerifier

    Private Const TableName As String = "ツアー"
    Private Const FieldName As String = "最少催行人数"
    Private Const FieldTitle As String = "最少人数"
    Private Const FieldSize As Integer = 4

    ''' <inheritdoc/>
    Protected Overrides ReadOnly Property IsNeedMistakeCheckAtReal() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <inheritdoc/>
    Protected Overrides Sub SaveInner()
        'オブジェクトデザインを保存
        WorkOfficeManager.DoCmdSave(AcObjectType.acTable, Me.TableName)
    End Sub

    ''' <inheritdoc/>
    Protected Overrides Function VerifyInner() As Boolean

        ' A missing table returns here, before any COM object is obtained, so there is nothing to
        ' release.
        If Not WorkOfficeManager.IsExistsTable(TableName) Then
            Return False
        End If

        'アプリケーションを取得
        Dim objApp As Microsoft.Office.Interop.Access.Application = WorkOfficeManager.Application

        'オブジェクト定義
        Dim objDb As Microsoft.Office.Interop.Access.Dao.Database = Nothing
        Dim objTableDefs As Microsoft.Office.Interop.Access.Dao.TableDefs = Nothing
        Dim objTableDef As Microsoft.Office.Interop.Access.Dao.TableDef = Nothing
        Dim objFields As Microsoft.Office.Interop.Access.Dao.Fields = Nothing
        Dim objField As Microsoft.Office.Interop.Access.Dao.Field = Nothing

        Try
            objDb = objApp.CurrentDb()
            objTableDefs = objDb.TableDefs
            objTableDef = objTableDefs(TableName)
            'テーブル定義の確認
            If objTableDef Is Nothing Then
                Return False
            End If

            objFields = objTableDef.Fields
            objField = objFields.Item(FieldName)
            ' String.Equals is ordinal, so the stored field name must match FieldName exactly,
            ' including letter case.
            If FieldName.Equals(objField.Name) = False Then
                Return False
            End If

            '---フィールド見出し---
            Dim strCaption As String = MyBase.GetPropertyValue(objField, "Caption")

            '見出しが期待するテキストではない
            If FieldTitle.Equals(strCaption) = False Then
                Return False
            End If

        Finally
            '解放処理
            Access15Manager.ComObjectRelease(objField)
            objField = Nothing

            Access15Manager.ComObjectRelease(objFields)
            objFields = Nothing

            Access15Manager.ComObjectRelease(objTableDef)
            objTableDef = Nothing

            Access15Manager.ComObjectRelease(objTableDefs)
            objTableDefs = Nothing

            Access15Manager.ComObjectRelease(objDb)
            objDb = Nothing
        End Try

        ' Reached only when every check passed; each earlier Return inside the Try runs Finally
        ' first.
        Return True

    End Function

    ''' <inheritdoc/>
    Protected Overrides Function VerifyInnerMistake() As Boolean

        'アプリケーションを取得
        Dim objApp As Microsoft.Office.Interop.Access.Application = WorkOfficeManager.Application

        'オブジェクト定義
        Dim objDb As Microsoft.Office.Interop.Access.Dao.Database = Nothing
        Dim objTableDefs As Microsoft.Office.Interop.Access.Dao.TableDefs = Nothing
        Dim objTableDef As Microsoft.Office.Interop.Access.Dao.TableDef = Nothing
        Dim objFields As Microsoft.Office.Interop.Access.Dao.Fields = Nothing
        Dim objField As Microsoft.Office.Interop.Access.Dao.Field = Nothing
        Dim objIndex As Microsoft.Office.Interop.Access.Dao.Index = Nothing

        Try
            ' Unlike VerifyInner, this method does not call IsExistsTable first, so a missing
            ' table is caught only through the TableDefs lookup below.
            objDb = objApp.CurrentDb()

            objTableDefs = objDb.TableDefs
            objTableDef = objTableDefs(TableName)
            'テーブル定義の確認
            If objTableDef Is Nothing Then
                Return False
            End If

            objFields = objTableDef.Fields
            objField = objFields.Item(FieldName)

            '---フィールドサイズ---
            Dim intSize As Integer = objField.Size
            ' The Size must equal FieldSize exactly. Any other size returns False before the other
            ' properties are read.
            If Not intSize = FieldSize Then
                '色リストのデータタイプで、フィールドサイズが期待値ではない
                Return False
            End If

            '--- 書式 ----
            Dim strFormat As String = MyBase.GetPropertyValue(objField, "Format")
            ' This check and each one after it treat Nothing and an empty string alike as unset.
            ' The first property that holds a value returns False.
            If Not String.IsNullOrEmpty(strFormat) Then
                '色リストのデータタイプで、書式が設定れらている
                Return False
            End If

            '--- 入力書式 ----
            Dim strInputMask As String = MyBase.GetPropertyValue(objField, "InputMask")
            If Not String.IsNullOrEmpty(strInputMask) Then
                '色リストのデータタイプで、入力書式が設定れらている
                Return False
            End If

            '---  規定値  ---
            Dim objDefaultValue As Object = objField.DefaultValue
            ' DefaultValue is held as an Object and converted late-bound to String for the
            ' IsNullOrEmpty test.
            If Not String.IsNullOrEmpty(objDefaultValue) Then
                '色リストのデータタイプで、規定値が設定れらている
                Return False
            End If

            '--- 入力規則 ---
            Dim strValidationRule As String = objField.ValidationRule
            If Not String.IsNullOrEmpty(strValidationRule) Then
                '色リストのデータタイプで、入力規則が設定れらている
                Return False
            End If

            '--- 標準メッセージ ---
            Dim strValidationMessage As String = objField.ValidationText
            If Not String.IsNullOrEmpty(strValidationMessage) Then
                '色リストのデータタイプで、エラーメッセージが設定れらている
                Return False
            End If

        Finally
            '解放処理
            Access15Manager.ComObjectRelease(objIndex)
            objIndex = Nothing

            Access15Manager.ComObjectRelease(objField)
            objField = Nothing

            Access15Manager.ComObjectRelease(objFields)
            objFields = Nothing

            Access15Manager.ComObjectRelease(objTableDef)
            objTableDef = Nothing

            Access15Manager.ComObjectRelease(objTableDefs)
            objTableDefs = Nothing

            Access15Manager.ComObjectRelease(objDb)
            objDb = Nothing
        End Try

        Return True

    End Function

End Class
