' Checks that the open Access database has the expected file name and contains each of four named
' tables holding records. VerifyInner returns False on the first failed check. It walks the DAO
' chain from the application's current database to its table definitions and reads each table's
' record count. Nested Finally blocks release every COM object it acquired, so the early returns
' still free them. SaveInner does nothing, so the check reads whatever state the database already
' has.
Imports Zalrovan.Mos.Core
Imports Microsoft.Office.Interop
Imports System.IO

#Region "問題2-1-1:データベース作成とテーブル作成"
Public Class Verifier2_01_01
    Inherits AbstractAccessVerifier

    Private Const MeanDataBaseName As String = "講座受講管理.accdb"

#Region "Property/Member"
    ''' <summary>
    ''' Tables are checked in this order, and the first one that is missing or empty ends the whole
    ''' check with False.
    ''' </summary>
    Private Shared ReadOnly MeanTableNameList As New List(Of String) From {"会員名簿", "講座", "講座区分", "申込"}
#End Region

#Region "Save/Verify"
    Protected Overrides Sub SaveInner()
        '処理なし
    End Sub

    Protected Overrides Function VerifyInner() As Boolean
        Dim app = Me.WorkOfficeManager.Application

        Dim db As Microsoft.Office.Interop.Access.Dao.Database = Nothing
        Dim tdfs As Microsoft.Office.Interop.Access.Dao.TableDefs = Nothing
        Try

            db = app.CurrentDb
            ' Only the file-name part of this path is compared, so the folder the database sits in
            ' does not matter. String.Equals compares ordinally and is case-sensitive.
            Dim dbName = db.Name '※2016/Access2016対応
            '-----データベース名が期待値と異なる場合はNG
            If Not Me.MeanDataBaseName.Equals(Path.GetFileName(dbName)) Then Return False

            tdfs = db.TableDefs
            For Each tblName As String In Verifier2_01_01.MeanTableNameList
                Dim tdf As Microsoft.Office.Interop.Access.Dao.TableDef = Nothing
                Try

                    '-----テーブルがない場合はNG
                    If Not Me.WorkOfficeManager.IsExistsTable(tblName) Then Return False

                    tdf = tdfs.Item(tblName)
                    '-----レコードが存在する場合は問題なし
                    If Me.Mode = TestMode.Real Then
                        If 0 < tdf.RecordCount Then
                            '問題なし
                        Else
                            Return False
                        End If
                    Else
                        ' Real mode demands a strictly positive count, while other modes also let
                        ' -1 through.
                        If 0 < tdf.RecordCount Then
                            '問題なし
                        ElseIf -1 = tdf.RecordCount Then
                            '問題なし(Jet Database Engineがデータ定義テーブルを最適化していない場合は-1で帰ってくる)
                        Else
                            Return False
                        End If
                    End If
                Finally
                    Access15Manager.ComObjectRelease(tdf)
                    tdf = Nothing
                End Try

            Next
        Finally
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
