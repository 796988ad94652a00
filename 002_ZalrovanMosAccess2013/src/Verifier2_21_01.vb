' Grades whether the SQL of query 講座実績等一覧クエリ contains EXPECTED_VALUE verbatim and has no ORDER BY
' clause. Unlike the other query checks, SaveInner saves nothing, and a query still open in Access
' fails immediately. VerifyInner finds the QueryDef by name and reads its SQL through the
' Properties collection rather than through its field list. It releases each Property, the
' Properties collection and the QueryDef in Finally blocks.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Access
Imports Microsoft.Office.Interop.Access.Dao
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Interop.Word
Imports Zalrovan.Mos.Core

Public Class Verifier2_21_01
    Inherits AbstractAccessVerifier

    Private Const QUERY_NAME As String = "講座実績等一覧クエリ"
    ''' <summary>
    ''' Matched as a literal substring of the stored SQL text, so every character, including the
    ''' bracketed tokens, must appear exactly in this order.
    ''' </summary>
    Private Const EXPECTED_VALUE As String = "IIf(Sum([日数][DBLQUOTE][KAIGYOU]<>[]0[DBLQUOTE]+[DBLQUOTE][KAIGYOU]<>[]8[DBLQUOTE]+[DBLQUOTE][KAIGYOU]<>[]1[DBLQUOTE][日数]=[]全日)"

#Region "採点"
    Protected Overrides Sub SaveInner()
    End Sub

    Protected Overrides Function VerifyInner() As Boolean

        ' クエリの存在チェック
        If (Not Me.WorkOfficeManager.IsExistsQuery(QUERY_NAME)) Then
            Return False
        End If

        ' クエリがロードされている場合
        If (Me.WorkOfficeManager.IsLoadedQuery(QUERY_NAME)) Then
            ' An open query counts as unfinished, so no DAO objects are fetched.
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

            ' Stays False if no QueryDef has the name or if its SQL fails either test.
            Dim exists_field_flag As Boolean = False

            For i As Integer = 0 To qdefs.Count - 1

                Dim qdef As DAO.QueryDef = Nothing

                Try
                    qdef = qdefs.Item(i)

                    If (QUERY_NAME <> qdef.Name) Then
                        Continue For
                    End If

                    Dim props As DAO.Properties = Nothing
                    Dim prop As DAO.Property = Nothing

                    Try
                        props = qdef.Properties
                        prop = props.Item("SQL")


                        Dim sql As String = CStr(prop.Value)
                        ' String.Contains is ordinal and case-sensitive, so a difference in
                        ' spacing or letter case fails.
                        If (Not sql.Contains(EXPECTED_VALUE)) Then
                            Continue For
                        End If

                        ' Upper-casing first catches order by in any letter case; the text ORDER
                        ' BY anywhere in the SQL fails.
                        If (sql.ToUpper.Contains("ORDER BY")) Then
                            Continue For
                        End If

                        exists_field_flag = True
                        ' Exit For runs the Finally blocks for the Property, Properties and
                        ' QueryDef before the return below.
                        Exit For
                    Finally
                        Access15Manager.ComObjectRelease(prop)
                        Access15Manager.ComObjectRelease(props)
                    End Try

                Finally
                    Access15Manager.ComObjectRelease(qdef)
                End Try
            Next
            Return exists_field_flag

        Finally
            Access15Manager.ComObjectRelease(qdefs)
            Access15Manager.ComObjectRelease(db)
        End Try

    End Function

#End Region

End Class
