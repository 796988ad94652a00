Imports System
Imports Microsoft.Office.Interop

Imports Zalrovan.Mos.Core

''' <summary>
''' 採点処理クラス。
''' </summary>
''' <remarks>
''' データベースの保存場所を指定してアクセス2013が起動され、テーブル[運賃一覧]が作成されている状態で実行されることが前提。
''' </remarks>
Public Class Verifier3_04_01
    Inherits AbstractAccessVerifier

    ''' <summary>
    ''' Table read by both checks through DAO; the same name goes to IsExistsTable and DoCmdSave, so
    ''' changing it changes which table is checked, inspected and saved.
    ''' </summary>
    Private Const TableName As String = "顧客"
    ''' <summary>
    ''' Field looked up by name inside that table; if the table has no such field, the lookup throws
    ''' and the method leaves through Finally without a result.
    ''' </summary>
    Private Const FieldName As String = "顧客名"

#Region "基底クラスの実装"

    ''' <summary>
    ''' 実環境でミステイク判定が必要かどうか
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides ReadOnly Property IsNeedMistakeCheckAtReal As Boolean
        Get
            ' Constant True for this class, whatever the database holds.
            Return True
        End Get
    End Property

    ''' <summary>
    ''' ミステイク判定で閉じるなど後処理を行う（Microsoft Office Access 2013固有）
    ''' </summary>
    ''' <remarks>
    ''' 採点で開くなどの処理が必要に場合、クラス変数に保存するなどの対処が必要。
    ''' </remarks>
    Protected Overrides Sub SaveInner()

        ' テーブル[運賃一覧]を保存する
        Me.WorkOfficeManager.DoCmdSave(Microsoft.Office.Interop.Access.AcObjectType.acTable, TableName)
    End Sub

    ''' <summary>
    ''' ミステイク判定内部処理（Microsoft Office Access 2013固有）
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Function VerifyInnerMistake() As Boolean

        ' テーブル[運賃一覧]がない場合、採点対象外なのでミステイク判定を終了
        If Not Me.WorkOfficeManager.IsExistsTable(TableName) Then
            ' Only absence stops this check; an open table is still inspected.
            Return False
        End If

        ' The Application object belongs to WorkOfficeManager and is not released here; only the
        ' DAO objects obtained below are released in Finally.
        Dim app As Microsoft.Office.Interop.Access.Application = Me.WorkOfficeManager.Application
        ' Declared before Try and set to Nothing so every variable is in scope for the release
        ' calls in Finally, even when an earlier lookup throws.
        Dim db As Microsoft.Office.Interop.Access.Dao.Database = Nothing
        Dim tblDefs As Microsoft.Office.Interop.Access.Dao.TableDefs = Nothing
        Dim tblDef As Microsoft.Office.Interop.Access.Dao.TableDef = Nothing
        Dim flds As Microsoft.Office.Interop.Access.Dao.Fields = Nothing
        Dim fld As Microsoft.Office.Interop.Access.Dao.Field = Nothing
        Dim idxs As Microsoft.Office.Interop.Access.Dao.Indexes = Nothing
        Dim idx As Microsoft.Office.Interop.Access.Dao.Index = Nothing
        Try
            ' Each step of the chain (database, table definitions, table, fields, field) is kept
            ' in its own variable so it can be released on its own afterwards.
            db = app.CurrentDb()
            tblDefs = db.TableDefs
            tblDef = tblDefs(TableName)
            flds = tblDef.Fields
            fld = flds(FieldName)

            ' フィールド[印刷日]について「必須」がTrueでなければミステイク
            If Not fld.Required Then
                ' The first failed condition ends the check with False and skips the later ones;
                ' leaving from inside Try still runs Finally.
                Return False
            End If

            ' This takes the first index in the collection, whichever it is. With no index on
            ' the table the lookup throws, and the exception leaves the method after the
            ' Finally block.
            idxs = tblDef.Indexes
            idx = idxs.Item(0)

            ' インデックスが一意でなければミステイク
            If Not idx.Unique Then
                ' Only the Unique flag of that index is read; which fields the index covers is not
                ' examined.
                Return False
            End If

            ' フィールド[印刷日]について以下の変更が行われていない場合、対象外
            ' * フィールドプロパティの[Unicode圧縮]を[いいえ]に設定
            If Not "False".Equals(Me.GetPropertyValue(fld, "UnicodeCompression")) Then
                ' GetPropertyValue's result is compared as text, so only the exact string "False"
                ' passes; Nothing or any other text returns False.
                Return False
            End If

            ' * フィールドプロパティの[IME入力モード]を指定の値に設定
            If Not "1".Equals(Me.GetPropertyValue(fld, "IMEMode")) Then
                ' IMEMode must come back as exactly the text "1"; any other value, or none,
                ' returns False.
                Return False
            End If

            ' * フィールドプロパティの[IME変換モード]を指定の値に設定
            If Not "0".Equals(Me.GetPropertyValue(fld, "IMESentenceMode")) Then
                ' IMESentenceMode must be exactly "0"; passing every check falls out of Try and
                ' reaches Return True.
                Return False
            End If
        Finally
            ' idx is released first because it was obtained last.
            Access15Manager.ComObjectRelease(idx)
            ' Setting each variable to Nothing after its release drops the managed reference as
            ' well.
            idx = Nothing
            Access15Manager.ComObjectRelease(idxs)
            idxs = Nothing
            Access15Manager.ComObjectRelease(fld)
            fld = Nothing
            Access15Manager.ComObjectRelease(flds)
            flds = Nothing
            Access15Manager.ComObjectRelease(tblDef)
            tblDef = Nothing
            Access15Manager.ComObjectRelease(tblDefs)
            tblDefs = Nothing
            ' The database object is released last, after every object obtained from it, so
            ' release runs in the reverse order of the lookups.
            Access15Manager.ComObjectRelease(db)
            db = Nothing
        End Try

        ' デフォルトでは、ミステイク判定結果はtrueとする
        Return True
    End Function

    ''' <summary>
    ''' 採点内部処理（Microsoft Office Access 2013固有）
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Function VerifyInner() As Boolean

        ' テーブル[運賃一覧]がない場合、採点対象外なので採点終了
        If Not Me.WorkOfficeManager.IsExistsTable(TableName) Then
            ' A missing table fails the grade at once, before any DAO object is obtained.
            Return False
        End If

        ' Same lookup chain as the mistake check, without the index objects.
        Dim app As Microsoft.Office.Interop.Access.Application = Me.WorkOfficeManager.Application
        Dim db As Microsoft.Office.Interop.Access.Dao.Database = Nothing
        Dim tblDefs As Microsoft.Office.Interop.Access.Dao.TableDefs = Nothing
        Dim tblDef As Microsoft.Office.Interop.Access.Dao.TableDef = Nothing
        Dim flds As Microsoft.Office.Interop.Access.Dao.Fields = Nothing
        Dim fld As Microsoft.Office.Interop.Access.Dao.Field = Nothing
        Try
            db = app.CurrentDb()
            tblDefs = db.TableDefs
            tblDef = tblDefs(TableName)
            flds = tblDef.Fields
            fld = flds(FieldName)

            ' フィールド[区分]について「空文字列の許可」がFalseでなければ不正
            If fld.AllowZeroLength Then
                ' Only AllowZeroLength is graded: True returns False and False passes.
                Return False
            End If
        Finally
            Access15Manager.ComObjectRelease(fld)
            fld = Nothing
            Access15Manager.ComObjectRelease(flds)
            flds = Nothing
            Access15Manager.ComObjectRelease(tblDef)
            tblDef = Nothing
            Access15Manager.ComObjectRelease(tblDefs)
            tblDefs = Nothing
            Access15Manager.ComObjectRelease(db)
            db = Nothing
        End Try

        ' 採点結果を返す
        Return True
    End Function

#End Region

End Class
