' Checks that the member-code field of the member table has a Size of 4, and, in a separate
' mistake check, that its other properties were left unset. SaveInner saves the table through
' DoCmdSave before verification, so the DAO definitions reflect the designer's latest edits.
' IsNeedMistakeCheckAtReal returns True, which keeps VerifyInnerMistake active in Real mode too.
' Both verify methods walk database, table definitions, table, fields and field, and release each
' COM object in reverse order in Finally.
Imports Zalrovan.Mos.Core
Imports Microsoft.Office.Interop

#Region "問題2-4-1:フィールドの編集（フィールドサイズ変更）"
Public Class Verifier2_04_01
    Inherits AbstractAccessVerifier

#Region "Property/Member"
    Private Const TableName As String = "会員名簿"
    Private Const FieldName As String = "会員コード"
#End Region

#Region "Save/Verify"

    Protected Overrides ReadOnly Property IsNeedMistakeCheckAtReal As Boolean
        Get
            Return True
        End Get
    End Property

    Protected Overrides Sub SaveInner()
        '指定オブジェクトを保存する
        Me.WorkOfficeManager.DoCmdSave(Access.AcObjectType.acTable, Verifier2_04_01.TableName)
    End Sub

    Protected Overrides Function VerifyInner() As Boolean

        '-----テーブルがある
        If Not Me.WorkOfficeManager.IsExistsTable(Verifier2_04_01.TableName) Then Return False

        Dim app = Me.WorkOfficeManager.Application


        Dim db As Microsoft.Office.Interop.Access.Dao.Database = Nothing
        Dim tdfs As Microsoft.Office.Interop.Access.Dao.TableDefs = Nothing
        Dim tdf As Microsoft.Office.Interop.Access.Dao.TableDef = Nothing

        Dim flds As Microsoft.Office.Interop.Access.Dao.Fields = Nothing
        Dim fld As Microsoft.Office.Interop.Access.Dao.Field = Nothing

        Try
            db = app.CurrentDb
            tdfs = db.TableDefs
            tdf = tdfs(Verifier2_04_01.TableName)

            flds = tdf.Fields
            fld = flds.Item(Verifier2_04_01.FieldName)

            ' For a DAO text field, Size is its character length, so the field must have been set
            ' to exactly 4. A missing field makes Item throw, and this method has no Catch, so the
            ' exception leaves VerifyInner.
            If 4 <> fld.Size Then Return False

        Finally
            ' Release runs in reverse order of acquisition, field first and database last, and
            ' each variable is cleared afterwards.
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
    ''' Format, InputMask and Caption are read through GetPropertyValue, while the validation rule,
    ''' validation text and default value come straight from the field. Any exception in the lookups
    ''' or reads is caught and turned into False rather than propagated.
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
            tdf = tdfs(Verifier2_04_01.TableName)

            flds = tdf.Fields
            fld = flds.Item(Verifier2_04_01.FieldName)

            '****その他のプロパティ確認****
            '-----書式が未設定
            If Not String.IsNullOrEmpty(Me.GetPropertyValue(fld, "Format")) Then Return False
            '-----入力マスクが未設定
            If Not String.IsNullOrEmpty(Me.GetPropertyValue(fld, "InputMask")) Then Return False
            '-----見出しが未設定
            If Not String.IsNullOrEmpty(Me.GetPropertyValue(fld, "Caption")) Then Return False
            '-----入力規則が未設定
            If Not String.IsNullOrEmpty(fld.ValidationRule) Then Return False
            '-----エラーメッセージが未設定
            If Not String.IsNullOrEmpty(fld.ValidationText) Then Return False
            '-----既定値が未設定
            If Not String.IsNullOrEmpty(fld.DefaultValue) Then Return False

        Catch ex As Exception
            '-----取得できない場合（None、Pending含む）
            Return False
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

#End Region
End Class
#End Region
