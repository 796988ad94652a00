' Checks that the member table's primary key consists of the member-code field alone. VerifyInner
' scans the table's indexes by position and skips any that are not both unique and primary. The
' remaining index must hold exactly one field with the expected name, so a composite key that
' includes that field does not count. Each index and its fields collection are released in nested
' Finally blocks inside the loop, which also run on Continue For.
Imports Zalrovan.Mos.Core
Imports Microsoft.Office.Interop
Imports System.Linq

#Region "問題2-5-1:フィールドの編集（主キー設定）"
Public Class Verifier2_05_01
    Inherits AbstractAccessVerifier

#Region "Property/Member"
    Private Const TableName As String = "会員名簿"
    Private Const FieldName As String = "会員コード"

#End Region

#Region "Save/Verify"

    Protected Overrides Sub SaveInner()
        '指定オブジェクトを保存する
        Me.WorkOfficeManager.DoCmdSave(Access.AcObjectType.acTable, Verifier2_05_01.TableName)
    End Sub

    Protected Overrides Function VerifyInner() As Boolean

        '-----テーブルがある
        If Not Me.WorkOfficeManager.IsExistsTable(Verifier2_05_01.TableName) Then Return False

        Dim app = Me.WorkOfficeManager.Application


        Dim db As Microsoft.Office.Interop.Access.Dao.Database = Nothing
        Dim tdfs As Microsoft.Office.Interop.Access.Dao.TableDefs = Nothing
        Dim tdf As Microsoft.Office.Interop.Access.Dao.TableDef = Nothing

        Dim idxs As Microsoft.Office.Interop.Access.Dao.Indexes = Nothing
        Dim ret As Boolean = False
        Try
            db = app.CurrentDb
            tdfs = db.TableDefs
            tdf = tdfs(Verifier2_05_01.TableName)

            idxs = tdf.Indexes

            ' An empty Indexes collection skips the loop and leaves ret False, so a table without
            ' a primary key fails.
            For i As Integer = 0 To idxs.Count - 1

                '----- For Each だとCOMリソースがリークしてしまうため使用しない
                Dim idx As Microsoft.Office.Interop.Access.Dao.Index = Nothing
                Try

                    idx = idxs(i)
                    If Not idx.Unique Then Continue For
                    If Not idx.Primary Then Continue For

                    '-----有効なインデックス（ほかの条件は満たしている）
                    '-----複合主キーを作成している場合はNG（条件では片方は満たしている場合）
                    Dim flds As Object = Nothing
                    Try
                        flds = idx.Fields
                        'Continue Forの場合でもFinallyで処理はされる。
                        If Not flds.Count = 1 Then Continue For
                        If Not flds(0).Name = Verifier2_05_01.FieldName Then Continue For
                        '指定インデックスに対して"会員コード"のフィールドによるインデックスが作成されている場合
                        ret = True
                    Finally
                        Access15Manager.ComObjectRelease(flds)
                        flds = Nothing
                    End Try
                Finally
                    Access15Manager.ComObjectRelease(idx)
                    idx = Nothing
                End Try

            Next

        Finally
            Access15Manager.ComObjectRelease(idxs)
            idxs = Nothing
            Access15Manager.ComObjectRelease(tdf)
            tdf = Nothing
            Access15Manager.ComObjectRelease(tdfs)
            tdfs = Nothing
            Access15Manager.ComObjectRelease(db)
            db = Nothing
        End Try

        Return ret

    End Function

#End Region

End Class
#End Region
