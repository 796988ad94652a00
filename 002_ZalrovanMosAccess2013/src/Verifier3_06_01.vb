' Grades a task on the 顧客 table: VerifyInner passes only when the table has records and none of
' them still contains a space in 顧客名 or フリガナ. SaveInner closes the table if it is open.
' VerifyInner reads the table through a read-only dynaset, so the check itself does not change the
' data.
Imports System
Imports Microsoft.Office.Interop

Imports Zalrovan.Mos.Core

''' <summary>
''' 採点処理クラス。
''' </summary>
''' <remarks>
''' データベースの保存場所を指定してアクセス2013が起動され、テーブル[運賃一覧]が作成されている状態で実行されることが前提。
''' </remarks>
Public Class Verifier3_06_01
    Inherits AbstractAccessVerifier

    Private Const TableName As String = "顧客"

#Region "基底クラスの実装"

    ''' <summary>
    ''' ミステイク判定で閉じるなど後処理を行う（Microsoft Office Access 2013固有）
    ''' </summary>
    ''' <remarks>
    ''' 採点で開くなどの処理が必要に場合、クラス変数に保存するなどの対処が必要。
    ''' </remarks>
    Protected Overrides Sub SaveInner()

        ' テーブル[運賃一覧]が開かれている場合は、閉じる
        If Me.WorkOfficeManager.IsLoadedTable(TableName) Then
            ' CloseTable is called only when IsLoadedTable reports the table as loaded.
            Me.WorkOfficeManager.CloseTable(TableName)
        End If
    End Sub

    ''' <summary>
    ''' 採点内部処理（Microsoft Office Access 2013固有）
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Function VerifyInner() As Boolean

        ' テーブル[運賃一覧]がない場合、採点対象外なので採点終了
        If Not Me.WorkOfficeManager.IsExistsTable(TableName) Then
            Return False
        End If

        Dim app As Microsoft.Office.Interop.Access.Application = Me.WorkOfficeManager.Application
        Dim db As Microsoft.Office.Interop.Access.Dao.Database = Nothing
        Dim tblDefs As Microsoft.Office.Interop.Access.Dao.TableDefs = Nothing
        Dim tblDef As Microsoft.Office.Interop.Access.Dao.TableDef = Nothing
        Dim rs As Microsoft.Office.Interop.Access.Dao.Recordset = Nothing
        Dim flds As Microsoft.Office.Interop.Access.Dao.Fields = Nothing
        Try
            db = app.CurrentDb()
            tblDefs = db.TableDefs
            tblDef = tblDefs(TableName)

            ' レコードがない場合は、採点対象外
            If (tblDef.RecordCount = 0) Then
                ' An empty table returns False, so a table cannot pass merely because it has no
                ' record containing a space.
                Return False
            End If

            ' 顧客名、フリガナの項目について、全件に対してスペースが除去されていない場合、不正
            rs = db.OpenRecordset(TableName, _
                Microsoft.Office.Interop.Access.Dao.RecordsetTypeEnum.dbOpenDynaset, _
                Microsoft.Office.Interop.Access.Dao.RecordsetOptionEnum.dbReadOnly)

            ' Access LIKE uses * as its wildcard, so '* *' matches any value with a space anywhere
            ' in it; a value such as 'ab cd' in either column matches and makes NoMatch False.
            rs.FindFirst("顧客名 LIKE '* *' or フリガナ LIKE '* *'")
            ' NoMatch is True only when no record matched, which is the pass case; the Finally
            ' block runs after this value is read, releasing rs and the table objects.
            Return rs.NoMatch
        Finally
            Access15Manager.ComObjectRelease(rs)
            rs = Nothing
            Access15Manager.ComObjectRelease(tblDef)
            tblDef = Nothing
            Access15Manager.ComObjectRelease(tblDefs)
            tblDefs = Nothing
            Access15Manager.ComObjectRelease(db)
            db = Nothing
        End Try
    End Function

#End Region

End Class
