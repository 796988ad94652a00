' Grades a task that edits 区分 values in the 顧客 table. VerifyInner requires the table to have
' records and one named customer's record to carry category C. VerifyInnerMistake requires the
' table not to be open and four other customer/category pairs to be present. Both open a read-only
' dynaset over the table, locate records with FindFirst criteria, and release the DAO objects from
' child to parent in a Finally block.
Imports System
Imports Microsoft.Office.Interop

Imports Zalrovan.Mos.Core

''' <summary>
''' 採点処理クラス。
''' </summary>
''' <remarks>
''' データベースの保存場所を指定してアクセス2013が起動され、テーブル[運賃一覧]が作成されている状態で実行されることが前提。
''' </remarks>
Public Class Verifier3_07_01
    Inherits AbstractAccessVerifier

    Private Const TableName As String = "顧客"

#Region "基底クラスの実装"

    ''' <summary>
    ''' 実環境でミステイク判定が必要かどうか
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides ReadOnly Property IsNeedMistakeCheckAtReal As Boolean
        Get
            ' Constant True; VerifyInnerMistake below is the check this class provides for that
            ' case.
            Return True
        End Get
    End Property

    ''' <summary>
    ''' ミステイク判定で閉じるなど後処理を行う（Microsoft Office Access 2013固有）
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub SaveInner()
    End Sub

    ''' <summary>
    ''' ミステイク判定内部処理（Microsoft Office Access 2013固有）
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Function VerifyInnerMistake() As Boolean

        ' テーブル[運賃一覧]がない場合、採点対象外なのでミステイク判定を終了
        If Not Me.WorkOfficeManager.IsExistsTable(TableName) _
            OrElse Me.WorkOfficeManager.IsLoadedTable(TableName) Then

            ' Unlike VerifyInner, this guard also returns False when the table is currently open.
            Return False
        End If

        Dim app As Microsoft.Office.Interop.Access.Application = Me.WorkOfficeManager.Application
        Dim db As Microsoft.Office.Interop.Access.Dao.Database = Nothing
        Dim tblDefs As Microsoft.Office.Interop.Access.Dao.TableDefs = Nothing
        Dim tblDef As Microsoft.Office.Interop.Access.Dao.TableDef = Nothing
        Dim rs As Microsoft.Office.Interop.Access.Dao.Recordset = Nothing
        Dim flds As Microsoft.Office.Interop.Access.Dao.Fields = Nothing
        Dim fld As Microsoft.Office.Interop.Access.Dao.Field = Nothing
        Try
            db = app.CurrentDb()
            tblDefs = db.TableDefs
            tblDef = tblDefs(TableName)

            ' レコードがない場合は、採点対象外
            If (tblDef.RecordCount = 0) Then
                ' An empty table returns False before the recordset is opened, so rs is still
                ' Nothing when the Finally block runs on this path.
                Return False
            End If

            ' 指定の顧客名 かつ 区分が[B]になっている全てのレコードが含まれない場合、不正
            rs = db.OpenRecordset(TableName, _
                Microsoft.Office.Interop.Access.Dao.RecordsetTypeEnum.dbOpenDynaset, _
                Microsoft.Office.Interop.Access.Dao.RecordsetOptionEnum.dbReadOnly)

            ' DAO FindFirst searches from the start of the recordset, so the four searches do not
            ' depend on where the previous one left the cursor; each needs at least one record
            ' with that name and that category.
            rs.FindFirst("顧客名 = '森田健二' and 区分 = 'B'")
            ' A single missing pair returns False; all four pairs must be found to reach the final
            ' True.
            If rs.NoMatch Then
                Return False
            End If

            ' 指定の顧客名 かつ 区分が[C]になっている全てのレコードが含まれない場合、不正
            rs.FindFirst("顧客名 = '石川直樹' and 区分 = 'C'")
            If rs.NoMatch Then
                Return False
            End If

            ' 指定の顧客名 かつ 区分が[A]になっている全てのレコードが含まれない場合、不正
            rs.FindFirst("顧客名 = '中村誠' and 区分 = 'A'")
            If rs.NoMatch Then
                Return False
            End If

            ' 指定の顧客名 かつ 区分が[B]になっている全てのレコードが含まれない場合、不正
            rs.FindFirst("顧客名 = '小林真紀' and 区分 = 'B'")
            If rs.NoMatch Then
                Return False
            End If
        Finally
            Access15Manager.ComObjectRelease(fld)
            fld = Nothing
            Access15Manager.ComObjectRelease(flds)
            flds = Nothing
            Access15Manager.ComObjectRelease(rs)
            rs = Nothing
            Access15Manager.ComObjectRelease(tblDef)
            tblDef = Nothing
            Access15Manager.ComObjectRelease(tblDefs)
            tblDefs = Nothing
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
            ' Only existence is checked here, so grading proceeds even when the table is open.
            Return False
        End If

        Dim app As Microsoft.Office.Interop.Access.Application = Me.WorkOfficeManager.Application
        Dim db As Microsoft.Office.Interop.Access.Dao.Database = Nothing
        Dim tblDefs As Microsoft.Office.Interop.Access.Dao.TableDefs = Nothing
        Dim tblDef As Microsoft.Office.Interop.Access.Dao.TableDef = Nothing
        Dim rs As Microsoft.Office.Interop.Access.Dao.Recordset = Nothing
        Dim flds As Microsoft.Office.Interop.Access.Dao.Fields = Nothing
        Dim fld As Microsoft.Office.Interop.Access.Dao.Field = Nothing
        Try
            db = app.CurrentDb()
            tblDefs = db.TableDefs
            tblDef = tblDefs(TableName)

            ' レコードがない場合は、採点対象外
            If (tblDef.RecordCount = 0) Then
                Return False
            End If

            ' 指定の顧客名のレコードについて、区分が[C]に変更されている
            rs = db.OpenRecordset(TableName, _
                Microsoft.Office.Interop.Access.Dao.RecordsetTypeEnum.dbOpenDynaset, _
                Microsoft.Office.Interop.Access.Dao.RecordsetOptionEnum.dbReadOnly)

            ' The name and 区分 = 'C' must hold on the same record; the name with any other category
            ' does not match.
            rs.FindFirst("顧客名 = '高橋和也' and 区分 = 'C'")
            If rs.NoMatch Then
                Return False
            End If

            ' After a successful FindFirst, the current record is the match, so this Fields
            ' collection belongs to that record.
            flds = rs.Fields
            fld = flds("区分")
            ' fld.Value is an Object, and String.Equals(Object) is true only for a String equal to
            ' C under ordinal comparison; Access criteria compare text without regard to case by
            ' default, so a stored lowercase c passes FindFirst but returns False here.
            If Not "C".Equals(fld.Value) Then
                Return False
            End If
        Finally
            ' Released from child to parent: the field, its collection, the recordset, then the
            ' table objects and the database.
            Access15Manager.ComObjectRelease(fld)
            fld = Nothing
            Access15Manager.ComObjectRelease(flds)
            flds = Nothing
            Access15Manager.ComObjectRelease(rs)
            rs = Nothing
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
