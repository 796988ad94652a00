' Verifies that the member table exists, holds at least one record, and has a numeric member code
' in every row. VerifyInner opens a read-only dynaset and uses FindFirst with an ISNUMERIC
' criterion to search for any non-numeric code. NoMatch after that search is the result. The
' recordset is closed before its COM reference is released, and the Finally block frees everything
' on every return path.
Imports Zalrovan.Mos.Core
Imports Microsoft.Office.Interop

#Region "問題2-3-1:レコードの入力"
Public Class Verifier2_03_01
    Inherits AbstractAccessVerifier

#Region "Property/Member"
    Private Const TableName As String = "会員名簿"
#End Region

#Region "Save/Verify"

    '-----オブジェクト保存
    Protected Overrides Sub SaveInner()
        '処理なし
    End Sub

    Protected Overrides Function VerifyInner() As Boolean

        '-----テーブルがある
        If Not Me.WorkOfficeManager.IsExistsTable(Verifier2_03_01.TableName) Then Return False

        Dim app = Me.WorkOfficeManager.Application


        Dim db As Microsoft.Office.Interop.Access.Dao.Database = Nothing
        Dim tdfs As Microsoft.Office.Interop.Access.Dao.TableDefs = Nothing
        Dim tdf As Microsoft.Office.Interop.Access.Dao.TableDef = Nothing

        Dim rst As Microsoft.Office.Interop.Access.Dao.Recordset = Nothing
        Dim flds As Microsoft.Office.Interop.Access.Dao.Fields = Nothing

        Try
            db = app.CurrentDb
            tdfs = db.TableDefs
            tdf = tdfs(Verifier2_03_01.TableName)

            '-----テーブルにレコードがある
            If 0 = tdf.RecordCount Then Return False

            '-----="ISNUMERIC(会員コード) = 0"となるレコードが存在しないことの確認
            rst = db.OpenRecordset(Verifier2_03_01.TableName, Access.Dao.RecordsetTypeEnum.dbOpenDynaset, Access.Dao.RecordsetOptionEnum.dbReadOnly)
            ' If FindFirst lands on a row whose code is not numeric, NoMatch becomes False and the
            ' check fails.
            rst.FindFirst("ISNUMERIC(会員コード) = 0")

            Return rst.NoMatch

        Finally
            If rst IsNot Nothing Then rst.Close()
            Access15Manager.ComObjectRelease(rst)
            rst = Nothing
            Access15Manager.ComObjectRelease(tdf)
            tdf = Nothing
            Access15Manager.ComObjectRelease(tdfs)
            tdfs = Nothing
            Access15Manager.ComObjectRelease(db)
            db = Nothing
        End Try

    End Function

#End Region
End Class
#End Region
