' Grades whether the current database has a relationship from table 会員 to foreign table 会員申込
' joined on the single field pair 会員コード, with an accepted Attributes value. Unlike the scans in
' other verifiers that read Relations without this guard, VerifyInner first fails if the
' relationship window is still open in Access. It then scans db.Relations by index and stops at
' the first relation that passes the table, attribute, field-count and field-name tests. Nested
' Finally blocks release each Relation, its Fields and its Field on every path out of an
' iteration.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Access
Imports Microsoft.Office.Interop.Access.Dao
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Interop.Word
Imports Zalrovan.Mos.Core

Public Class Verifier2_18_01
    Inherits AbstractAccessVerifier

    Private Const TABLE_NAME As String = "会員"
    Private Const FOREIGN_TABLE_NAME As String = "会員申込"
    '更新ルール　対象フィールド
    Private Const CASCADE_UPDATE_FIELD_NAME As String = "会員コード"

#Region "採点"

    Protected Overrides Sub SaveInner()
    End Sub

    Protected Overrides Function VerifyInner() As Boolean
        ' リレーションシップがロードされている場合
        If (Me.WorkOfficeManager.IsLoadedRelationship()) Then
            ' An open relationship window means the answer is treated as unfinished, so no DAO
            ' objects are fetched.
            Return False
        End If

        ' Access操作対象インスタンス取得
        Dim app As Microsoft.Office.Interop.Access.Application = Me.WorkOfficeManager.Application

        Dim db As DAO.Database = Nothing
        Dim relations As DAO.Relations = Nothing
        Dim tdefs As DAO.TableDefs = Nothing

        Try
            ' カレントデータベース取得
            db = app.CurrentDb()

            ' テーブル一覧を取得
            relations = db.Relations
            ' Stays False unless a relation passes every test; an empty Relations collection gives
            ' False.
            Dim existtable_flag As Boolean = False
            ' テーブル取得
            For i As Integer = 0 To relations.Count - 1

                Dim relation As Dao.Relation = Nothing

                Try
                    relation = relations.Item(i)

                    ' Both names are matched ordinally and case-sensitively; a relationship
                    ' defined in the reverse direction fails.
                    If (Not TABLE_NAME.Equals(relation.Table)) Then
                        Continue For
                    End If
                    If (Not FOREIGN_TABLE_NAME.Equals(relation.ForeignTable)) Then
                        Continue For
                    End If
                    ' In Mistake mode only an Attributes value of exactly 0 passes; in other modes
                    ' 0 or 4 pass. The whole value is compared, so an extra flag bit fails.
                    If (MyBase.Mode = TestMode.Mistake) Then
                        If (relation.Attributes <> 0) Then
                            Continue For
                        End If
                    Else
                        If (relation.Attributes <> 0 AndAlso relation.Attributes <> 4) Then
                            Continue For
                        End If
                    End If


                    Dim flds As DAO.Fields = Nothing

                    Try
                        flds = relation.Fields

                        ' A multi-field relationship is rejected even if 会員コード is one of its field
                        ' pairs.
                        If (flds.Count <> 1) Then
                            Continue For
                        End If

                        Dim fld As Dao.Field = Nothing

                        Try
                            fld = flds.Item(0)

                            ' Name and ForeignName must both equal CASCADE_UPDATE_FIELD_NAME.
                            If (CASCADE_UPDATE_FIELD_NAME <> fld.Name) Then
                                Continue For
                            End If
                            If (CASCADE_UPDATE_FIELD_NAME <> fld.ForeignName) Then
                                Continue For
                            End If
                            existtable_flag = True
                            ' Exit For runs the enclosing Finally blocks first, so the matched
                            ' objects are released before returning.
                            Exit For
                        Finally
                            Access15Manager.ComObjectRelease(fld)
                        End Try

                    Finally
                        Access15Manager.ComObjectRelease(flds)
                    End Try

                Finally
                    Access15Manager.ComObjectRelease(relation)
                End Try
            Next
            ' Returned inside the Try; the outer Finally releases the collection and database
            ' afterwards.
            Return existtable_flag
        Finally
            Access15Manager.ComObjectRelease(tdefs)
            Access15Manager.ComObjectRelease(relations)
            Access15Manager.ComObjectRelease(db)
        End Try
    End Function

#End Region

End Class
