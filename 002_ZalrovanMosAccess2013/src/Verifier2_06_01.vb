' Checks that the member-code field's caption equals "No." and, through the mistake check, that
' the edit left its other settings alone. SaveInner saves the table first so DAO sees the
' committed design. VerifyInner reads Caption straight from the field's Properties collection.
' VerifyInnerMistake confirms the size is still 4 and that format, input mask, validation rule and
' validation text are all empty. IsNeedMistakeCheckAtReal returns True, so the mistake check
' applies in Real mode as well.
Imports Zalrovan.Mos.Core
Imports Microsoft.Office.Interop

#Region "問題2-6-1:フィールドの編集（表示フィールドラベル設定）"
Public Class Verifier2_06_01
    Inherits AbstractAccessVerifier

#Region "Property/Member"
    Private Const TableName As String = "会員名簿"
    Private Const FieldName As String = "会員コード"
    Private Const FieldTitle As String = "No."
    'フィールドサイズ変更をしていない場合、初期設定値:50
    Private Const FieldSize As Integer = 4

#End Region

#Region "Save/Verify"

    Protected Overrides ReadOnly Property IsNeedMistakeCheckAtReal As Boolean
        Get
            Return True
        End Get
    End Property

    Protected Overrides Sub SaveInner()
        '指定オブジェクトを保存する
        Me.WorkOfficeManager.DoCmdSave(Access.AcObjectType.acTable, Verifier2_06_01.TableName)
    End Sub

    Protected Overrides Function VerifyInner() As Boolean

        '-----テーブルがある
        If Not Me.WorkOfficeManager.IsExistsTable(Verifier2_06_01.TableName) Then Return False

        Dim app = Me.WorkOfficeManager.Application

        Dim db As Microsoft.Office.Interop.Access.Dao.Database = Nothing
        Dim tdfs As Microsoft.Office.Interop.Access.Dao.TableDefs = Nothing
        Dim tdf As Microsoft.Office.Interop.Access.Dao.TableDef = Nothing

        Dim flds As Microsoft.Office.Interop.Access.Dao.Fields = Nothing
        Dim fld As Microsoft.Office.Interop.Access.Dao.Field = Nothing

        Try
            db = app.CurrentDb
            tdfs = db.TableDefs
            tdf = tdfs(Verifier2_06_01.TableName)

            flds = tdf.Fields
            ' The Caption read that follows has no Catch around it, so if the property cannot be
            ' read, the exception propagates out of VerifyInner rather than yielding False.
            fld = flds.Item(Verifier2_06_01.FieldName)

            '*****その他のプロパティ確認****
            '-----表示フィールドラベルが未設定
            If Not fld.Properties("Caption").Value = Verifier2_06_01.FieldTitle Then Return False

        Finally
            Access15Manager.ComObjectRelease(fld)
            fld = Nothing
            Access15Manager.ComObjectRelease(flds)
            flds = Nothing
            Access15Manager.ComObjectRelease(tdf)
            tdf = Nothing
            Access15Manager.ComObjectRelease(tdfs)
            tdfs = Nothing
            Access15Manager.ComObjectRelease(db)
            db = Nothing
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Unlike VerifyInner, this method does not confirm the table exists first. Any exception in
    ''' the lookups or property reads is caught and turned into False.
    ''' </summary>
    Protected Overrides Function VerifyInnerMistake() As Boolean
        Dim app = Me.WorkOfficeManager.Application


        Dim db As Microsoft.Office.Interop.Access.Dao.Database = Nothing
        Dim tdfs As Microsoft.Office.Interop.Access.Dao.TableDefs = Nothing
        Dim tdf As Microsoft.Office.Interop.Access.Dao.TableDef = Nothing

        Dim flds As Microsoft.Office.Interop.Access.Dao.Fields = Nothing
        Dim fld As Microsoft.Office.Interop.Access.Dao.Field = Nothing

        Try
            db = app.CurrentDb
            tdfs = db.TableDefs
            tdf = tdfs(Verifier2_06_01.TableName)

            flds = tdf.Fields
            ' The size must still match FieldSize, the same 4 that Verifier2_04_01 requires, so
            ' resizing the field while setting the caption fails here.
            fld = flds.Item(Verifier2_06_01.FieldName)

            '****その他のプロパティ確認****
            '-----エラー:サイズが変更されている
            If Not fld.Size = Verifier2_06_01.FieldSize Then Return False
            '-----書式が未設定
            If Not String.IsNullOrEmpty(Me.GetPropertyValue(fld, "Format")) Then Return False
            '-----入力マスクが未設定
            If Not String.IsNullOrEmpty(Me.GetPropertyValue(fld, "InputMask")) Then Return False
            '-----入力規則が未設定
            If Not String.IsNullOrEmpty(fld.ValidationRule) Then Return False
            '-----エラーメッセージが未設定
            If Not String.IsNullOrEmpty(fld.ValidationText) Then Return False

        Catch ex As Exception
            '-----取得できない場合（None、Pending含む）
            Return False
        Finally
            ' Release order mirrors acquisition in reverse, and each variable is cleared after its
            ' release.
            Access15Manager.ComObjectRelease(fld)
            fld = Nothing
            Access15Manager.ComObjectRelease(flds)
            flds = Nothing
            Access15Manager.ComObjectRelease(tdf)
            tdf = Nothing
            Access15Manager.ComObjectRelease(tdfs)
            tdfs = Nothing
            Access15Manager.ComObjectRelease(db)
            db = Nothing
        End Try

        Return True

    End Function


#End Region

End Class
#End Region
