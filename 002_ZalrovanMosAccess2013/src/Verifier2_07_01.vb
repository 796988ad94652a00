' Checks that the member table is closed, has exactly 30 records, and no longer contains a row
' matching a fixed name. VerifyInner first rejects the result if the table is still loaded in
' Access. It then checks the record count and uses FindFirst on a read-only dynaset to look for
' the name. SaveInner does nothing, so only state already in the database is seen.
Imports Zalrovan.Mos.Core
Imports Microsoft.Office.Interop

#Region "問題2-7-1：レコードの編集（表示のみで更新）"
Public Class Verifier2_07_01
    Inherits AbstractAccessVerifier

#Region "Property/Member"

    Private Const TableName As String = "会員名簿"

#End Region

#Region "Save/Verify"

    Protected Overrides Sub SaveInner()
        '処理なし
    End Sub

    Protected Overrides Function VerifyInner() As Boolean

        '-----テーブルがある
        If Not Me.WorkOfficeManager.IsExistsTable(Verifier2_07_01.TableName) Then Return False

        '-----テーブル開いていない
        If Me.WorkOfficeManager.IsLoadedTable(Verifier2_07_01.TableName) Then Return False

        Dim app = Me.WorkOfficeManager.Application

        Dim db As Microsoft.Office.Interop.Access.Dao.Database = Nothing
        Dim tdfs As Microsoft.Office.Interop.Access.Dao.TableDefs = Nothing
        Dim tdf As Microsoft.Office.Interop.Access.Dao.TableDef = Nothing

        Dim rst As Microsoft.Office.Interop.Access.Dao.Recordset = Nothing
        Dim flds As Microsoft.Office.Interop.Access.Dao.Fields = Nothing

        Try
            db = app.CurrentDb
            tdfs = db.TableDefs
            tdf = tdfs(Verifier2_07_01.TableName)

            '-----テーブルにレコードが存在する
            If Me.Mode = TestMode.Real Then
                ' Real mode needs the count to be exactly 30, while other modes also accept -1,
                ' the value DAO may report when the count is not yet known.
                If 30 <> tdf.RecordCount Then Return False
            Else
                If 30 <> tdf.RecordCount Then
                    If tdf.RecordCount <> -1 Then Return False
                End If
            End If

            '-----テーブルに目的レコードがない　=   目的テーブルに対象の"氏名"のレコードがあればNG

            rst = db.OpenRecordset(Verifier2_07_01.TableName, Access.Dao.RecordsetTypeEnum.dbOpenDynaset, Access.Dao.RecordsetOptionEnum.dbReadOnly)
            ' NoMatch True means the named row is absent, which is the passing case.
            rst.FindFirst("氏名 = '山田太郎'")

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
