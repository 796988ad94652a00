' Grades a task on the 区分 table by requiring it to exist and to hold exactly four records;
' SaveInner does nothing because the check opens no table. The DAO objects taken from CurrentDb
' are released from child to parent in the Finally block, whether the count check passes or not.
Imports System
Imports Microsoft.Office.Interop

Imports Zalrovan.Mos.Core

''' <summary>
''' 採点処理クラス。
''' </summary>
''' <remarks>
''' データベースの保存場所を指定してアクセス2013が起動され、テーブル[運賃一覧]が作成されている状態で実行されることが前提。
''' </remarks>
Public Class Verifier3_03_01
    Inherits AbstractAccessVerifier

    Private Const TableName As String = "区分"

#Region "基底クラスの実装"

    ''' <summary>
    ''' ミステイク判定で閉じるなど後処理を行う（Microsoft Office Access 2013固有）
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub SaveInner()
    End Sub

    ''' <summary>
    ''' 採点内部処理（Microsoft Office Access 2013固有）
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Function VerifyInner() As Boolean

        ' テーブル[運賃一覧]がない場合、採点対象外なので採点終了
        If Not Me.WorkOfficeManager.IsExistsTable(TableName) Then
            ' A missing table returns before any DAO object is obtained.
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

            ' レコード件数をチェック

            ' レコード件数が指定の件数でない場合、採点対象外
            If tblDef.RecordCount <> 4 Then
                Return False
            End If
        Finally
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
