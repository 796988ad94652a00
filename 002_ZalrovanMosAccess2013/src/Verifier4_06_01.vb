' Checks the field named by FieldName in the table named by TableName. VerifyInner requires a text
' field whose Size equals MeanFieldSize, and in TestMode.Real also exactly eight fields in the
' table. VerifyInnerMistake requires Format, InputMask, Caption, default value, validation rule
' and validation text all to be unset. Both methods read through the current database's DAO
' TableDefs and release each COM reference in Finally. SaveInner saves the table design through
' DoCmdSave.
Imports Microsoft.Office.Interop.Access
Imports Microsoft.Office.Interop.Access.Dao
Imports Zalrovan.Mos.Core

''' <summary>
''' 4-6-1 テーブルのフィールドサイズの設定を行う
''' </summary>
Public Class Verifier4_06_01
    Inherits AbstractAccessVerifier

    Private Const TableName As String = "顧客情報"
    Private Const FieldName As String = "顧客ID"

    ''' <summary>
    ''' フィールドサイズ
    ''' </summary>
    Private Const MeanFieldSize As Integer = 5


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

        'テーブルの存在チェック
        If WorkOfficeManager.IsExistsTable(TableName) = False Then
            ' This return comes before the Try, so no COM object has been obtained yet.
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

            If objTableDef Is Nothing Then
                Return False
            End If
            objFields = objTableDef.Fields

            ' The field count applies only in TestMode.Real. For example, a table with a ninth
            ' field fails in Real mode but can pass in other modes.
            If Mode = TestMode.Real AndAlso Not objFields.Count = 8 Then
                '元のテーブルにフィールドが追加されている
                Return False
            End If

            ' Any exception from the field lookup or the property reads, such as a missing field,
            ' becomes False. The outer Finally still releases the objects.
            Try
                'チェック対象のフィールド取得
                objField = objFields.Item(FieldName)

                'フィールド名称の一致確認
                If FieldName.Equals(objField.Name) = False Then
                    Return False
                End If

                'フィールドデータ型確認(テキスト型)
                If objField.Type <> DataTypeEnum.dbText Then
                    Return False
                End If

                'フィールドサイズ確認
                If objField.Size <> MeanFieldSize Then
                    Return False
                End If
            Catch ex As Exception
                Return False
            End Try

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

            ' There is no existence check or exception handler here, so a missing table or field
            ' surfaces as an exception from the lookups.
            objDb = objApp.CurrentDb()

            objTableDefs = objDb.TableDefs
            objTableDef = objTableDefs(TableName)

            If objTableDef Is Nothing Then
                Return False
            End If

            objFields = objTableDef.Fields

            'チェック対象のフィールド取得
            objField = objFields.Item(FieldName)

            '--- 書式 ----
            Dim strFormat As String = MyBase.GetPropertyValue(objField, "Format")
            ' This check and each one after it return False at the first property holding a value.
            ' Nothing and an empty string both count as unset.
            If Not String.IsNullOrEmpty(strFormat) Then
                '書式が設定れらている
                Return False
            End If

            '--- 入力書式 ----
            Dim strInputMask As String = MyBase.GetPropertyValue(objField, "InputMask")
            If Not String.IsNullOrEmpty(strInputMask) Then
                '入力書式が設定れらている
                Return False
            End If

            'フィールド見出し
            Dim strCaption As String = MyBase.GetPropertyValue(objField, "Caption")
            ' Unlike VerifyInner's checks, this requires the caption to be unset, so a field given
            ' any caption fails here.
            If Not String.IsNullOrEmpty(strCaption) Then
                '見出しが設定されている
                Return False
            End If

            '---  規定値  ---
            Dim objDefaultValue As Object = objField.DefaultValue
            ' DefaultValue comes back as an Object and is converted late-bound to String for the
            ' IsNullOrEmpty test.
            If Not String.IsNullOrEmpty(objDefaultValue) Then
                '規定値が設定れらている
                Return False
            End If

            '--- 入力規則 ---
            Dim strValidationRule As String = objField.ValidationRule
            If Not String.IsNullOrEmpty(strValidationRule) Then
                '入力規則が設定れらている
                Return False
            End If

            '--- 標準メッセージ ---
            Dim strValidationMessage As String = objField.ValidationText
            If Not String.IsNullOrEmpty(strValidationMessage) Then
                'エラーメッセージが設定れらている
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
