' Grades whether query 講座実績等一覧クエリ ends with field 定員 taken from table 区分. SaveInner saves the
' query through DoCmdSave, and VerifyInner reads the stored field list through DAO. VerifyInner
' checks that the query exists, finds its QueryDef by name, and tests each field's source table,
' name and position. One Field variable is reused across the inner loop and released before each
' reassignment and again in its Finally block.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Access
Imports Microsoft.Office.Interop.Access.Dao
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Interop.Word
Imports Zalrovan.Mos.Core

Public Class Verifier2_20_01
    Inherits AbstractAccessVerifier

    Private Const QUERY_NAME As String = "講座実績等一覧クエリ"
    Private Const TABLE_NAME As String = "区分"
    Private Const FIELD_NAME As String = "定員"


#Region "採点"
    Protected Overrides Sub SaveInner()

        Me.WorkOfficeManager.DoCmdSave(AcObjectType.acQuery, QUERY_NAME)
    End Sub

    Protected Overrides Function VerifyInner() As Boolean

        ' クエリの未保存を防がないとエラーになる

        ' クエリの存在チェック
        If (Not Me.WorkOfficeManager.IsExistsQuery(QUERY_NAME)) Then
            Return False
        End If

        ' Access操作対象インスタンス取得
        Dim app As Microsoft.Office.Interop.Access.Application = Me.WorkOfficeManager.Application

        Dim db As DAO.Database = Nothing
        Dim qdefs As DAO.QueryDefs = Nothing


        Try
            ' カレントデータベース取得
            db = app.CurrentDb()

            ' クエリ一覧を取得
            qdefs = db.QueryDefs

            ' Stays False if no QueryDef has the name or if no field passes all three tests.
            Dim exists_field_flag As Boolean = False

            For i As Integer = 0 To qdefs.Count - 1

                Dim qdef As DAO.QueryDef = Nothing

                Try
                    qdef = qdefs.Item(i)

                    If (QUERY_NAME <> qdef.Name) Then
                        Continue For
                    End If

                    Dim flds As DAO.Fields = Nothing


                    Try
                        flds = qdef.Fields
                        ' Declared outside the loop so the release at the top of each iteration
                        ' frees the previous field, and the Finally frees the last field.
                        Dim fld As DAO.Field = Nothing

                        Try
                            For n As Integer = 0 To flds.Count - 1

                                Access15Manager.ComObjectRelease(fld)
                                fld = Nothing
                                fld = flds.Item(n)

                                ' SourceTable ties the field to table 区分; a 定員 column from another
                                ' table does not count.
                                If (Not TABLE_NAME.Equals(fld.SourceTable)) Then
                                    Continue For
                                End If
                                If (Not FIELD_NAME.Equals(fld.Name)) Then
                                    Continue For
                                End If
                                ' Only the last position passes: with 6 fields, 定員 must be at
                                ' index 5, and at index 3 it is skipped.
                                If (n <> flds.Count - 1) Then
                                    Continue For
                                End If
                                exists_field_flag = True
                                Exit For
                            Next
                        Finally
                            Access15Manager.ComObjectRelease(fld)
                        End Try
                    Finally
                        Access15Manager.ComObjectRelease(flds)
                    End Try
                Finally
                    Access15Manager.ComObjectRelease(qdef)
                End Try
            Next
            ' Returned inside the Try, so the Finally still releases the QueryDefs collection and
            ' database.
            Return exists_field_flag

        Finally
            Access15Manager.ComObjectRelease(qdefs)
            Access15Manager.ComObjectRelease(db)
        End Try

    End Function

#End Region

End Class
