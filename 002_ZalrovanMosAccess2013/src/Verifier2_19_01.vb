' Grades whether query 講座実績等一覧クエリ no longer outputs the field 終日講座D while still outputting 講座コード,
' 講座名, 単価 and 日数. SaveInner saves the query through DoCmdSave, and VerifyInner reads the stored
' design through DAO. VerifyInner checks that the query exists, finds its QueryDef by name in
' QueryDefs, and makes one pass over its fields to set two flags. The result depends on both
' flags.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Access
Imports Microsoft.Office.Interop.Access.Dao
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Interop.Word
Imports Zalrovan.Mos.Core

Public Class Verifier2_19_01
    Inherits AbstractAccessVerifier

    Private Const QUERY_NAME As String = "講座実績等一覧クエリ"
    Private Const FIELD_NAME As String = "終日講座D"
    ''' <summary>
    ''' Holds four names; the count test after the field loop requires all four to be found.
    ''' </summary>
    Private Shared ReadOnly OTHER_FIELD_NAMES As List(Of String) = New List(Of String)(New String() {"講座コード", "講座名", "単価", "日数"})

#Region "採点"
    Protected Overrides Sub SaveInner()

        ' Saves the query design so that DAO reads the current fields.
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

            ' Both flags are set only from the QueryDef whose name matches; if no QueryDef
            ' matches, both stay False and the result is False.
            Dim exists_field_flag As Boolean = False
            Dim othersexists_fields_flag As Boolean = False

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

                        ' Counts fields whose names appear in OTHER_FIELD_NAMES; other fields in
                        ' the query neither help nor hurt.
                        Dim othersexists_fields As Integer = 0

                        For n As Integer = 0 To flds.Count - 1

                            Dim fld As DAO.Field = Nothing

                            Try
                                fld = flds.Item(n)

                                ' Finding the removed field sets the flag, but the loop still runs
                                ' over the remaining fields.
                                If (fld.Name = FIELD_NAME) Then
                                    exists_field_flag = True
                                ElseIf (OTHER_FIELD_NAMES.Contains(fld.Name)) Then
                                    othersexists_fields += 1
                                End If

                            Finally
                                Access15Manager.ComObjectRelease(fld)
                            End Try

                        Next
                        ' For example, with only 講座コード, 講座名 and 単価 present the count is 3, not 4,
                        ' so the flag stays False.
                        If (OTHER_FIELD_NAMES.Count = othersexists_fields) Then
                            othersexists_fields_flag = True
                        End If
                    Finally
                        Access15Manager.ComObjectRelease(flds)
                    End Try
                Finally
                    Access15Manager.ComObjectRelease(qdef)
                End Try
            Next
            Dim ret_string As Boolean
            ret_string = True

            ' The presence of 終日講座D decides first: if it is present, the result is False whatever
            ' else is there. If all four other names are present and it is gone, the result is
            ' True.
            If exists_field_flag = True Then
                ret_string = False
            ElseIf othersexists_fields_flag = False Then
                ret_string = False
            Else
                ret_string = True
            End If

            Return ret_string

        Finally

            Access15Manager.ComObjectRelease(qdefs)
            Access15Manager.ComObjectRelease(db)
        End Try

    End Function

#End Region

End Class
