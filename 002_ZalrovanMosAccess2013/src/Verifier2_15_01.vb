' Grades whether the 入会年度 field of table 会員 has its Format property set to exactly yyyy. A
' separate mistake check confirms that the field's other settings were left empty. VerifyInner
' first rejects the answer if the table is missing or still open, then walks CurrentDb, TableDefs,
' Fields and the field's Properties to compare the Format value. VerifyInnerMistake walks the same
' path, and fails if input mask, caption, default value, validation rule or validation text holds
' any text. Each method releases every DAO object it fetched in a Finally block, innermost first,
' however it exits.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Access
Imports Microsoft.Office.Interop.Access.Dao
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Interop.Word
Imports Zalrovan.Mos.Core

Public Class Verifier2_15_01
    Inherits AbstractAccessVerifier

    Private Const TABLE_NAME As String = "会員"
    Private Const FIELD_NAME As String = "入会年度"
    Private Const MEAN_FORMAT As String = "yyyy"


#Region "採点"

#Region "セル設定精度"
    Protected Overrides ReadOnly Property IsNeedMistakeCheckAtReal() As Boolean
        Get
            Return True
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Empty because this task has nothing to save; both checks read the stored table design
    ''' through DAO.
    ''' </summary>
    Protected Overrides Sub SaveInner()

    End Sub

    Protected Overrides Function VerifyInner() As Boolean
        ' テーブルの存在チェック
        If (Not Me.WorkOfficeManager.IsExistsTable(TABLE_NAME)) Then
            Return False
        End If

        ' テーブルがロードされている場合
        If (Me.WorkOfficeManager.IsLoadedTable(TABLE_NAME)) Then
            ' A table still open in Access counts as unfinished and fails before any DAO object is
            ' fetched.
            Return False
        End If

        ' Access操作対象インスタンス取得
        Dim app As Microsoft.Office.Interop.Access.Application = Me.WorkOfficeManager.Application

        ' Declared before the Try so the Finally block can reach them; any not yet assigned when
        ' an error occurs are still Nothing there.
        Dim db As DAO.Database = Nothing
        Dim props As DAO.Properties = Nothing
        Dim prop As DAO.Property = Nothing
        Dim tdefs As DAO.TableDefs = Nothing
        Dim tdef As DAO.TableDef = Nothing
        Dim flds As DAO.Fields = Nothing
        Dim fld As DAO.Field = Nothing

        Try
            ' カレントデータベース取得
            db = app.CurrentDb()

            ' テーブル一覧を取得
            tdefs = db.TableDefs

            ' テーブル取得
            tdef = tdefs.Item(TABLE_NAME)

            ' フィールド一覧を取得
            flds = tdef.Fields

            ' フィールド取得 
            fld = flds.Item(FIELD_NAME)

            props = fld.Properties
            ' There is no Catch in this method, so a missing field or Format property raises an
            ' error to the caller after the Finally releases what was fetched.
            prop = props("Format")
            ' Value is typed Object, so this is a late-bound comparison; only the whole string
            ' yyyy passes, and a Format such as yyyy/mm returns False.
            If (Not (prop.Value = MEAN_FORMAT)) Then
                Return False
            End If
        Finally
            Access15Manager.ComObjectRelease(prop)
            Access15Manager.ComObjectRelease(props)
            Access15Manager.ComObjectRelease(fld)
            Access15Manager.ComObjectRelease(flds)
            Access15Manager.ComObjectRelease(tdef)
            Access15Manager.ComObjectRelease(tdefs)
            Access15Manager.ComObjectRelease(db)
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Walks to the same field as VerifyInner but skips the existence and open checks; any
    ''' exception, including a missing table or field, is caught and yields False.
    ''' </summary>
    Protected Overrides Function VerifyInnerMistake() As Boolean


        ' Access操作対象インスタンス取得
        Dim app As Microsoft.Office.Interop.Access.Application = Me.WorkOfficeManager.Application

        Dim db As DAO.Database = Nothing
        Dim tdefs As DAO.TableDefs = Nothing
        Dim tdef As DAO.TableDef = Nothing
        Dim flds As DAO.Fields = Nothing
        Dim fld As DAO.Field = Nothing

        Try
            ' カレントデータベース取得
            db = app.CurrentDb()

            ' テーブル一覧を取得
            tdefs = db.TableDefs

            ' テーブル取得
            tdef = tdefs.Item(TABLE_NAME)

            ' フィールド一覧を取得
            flds = tdef.Fields

            ' フィールド取得 
            fld = flds.Item(FIELD_NAME)


            ' A property that comes back null or empty counts as not set; any text means the field
            ' was changed beyond the task.
            If (Not String.IsNullOrEmpty(Me.GetPropertyValue(fld, "InputMask"))) Then
                '入力マスク
                Return False
            End If

            If (Not String.IsNullOrEmpty(Me.GetPropertyValue(fld, "Caption"))) Then
                '見出し
                Return False
            End If

            ' DefaultValue is converted with CStr before the emptiness test, so any non-empty
            ' default fails.
            If (Not String.IsNullOrEmpty(CStr(fld.DefaultValue))) Then
                '既定値
                Return False
            End If

            If (Not String.IsNullOrEmpty(fld.ValidationRule)) Then
                '検証規則
                Return False
            End If
            If (Not String.IsNullOrEmpty(fld.ValidationText)) Then
                '検証メッセージ
                Return False
            End If
        Catch ex As Exception
            Return False
        Finally
            Access15Manager.ComObjectRelease(fld)
            Access15Manager.ComObjectRelease(flds)
            Access15Manager.ComObjectRelease(tdef)
            Access15Manager.ComObjectRelease(tdefs)
            Access15Manager.ComObjectRelease(db)
        End Try

        ' Reached only when all five settings were empty.
        Return True
    End Function

#End Region

End Class
