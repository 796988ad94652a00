' Checks the SQL of the 区分別顧客数 query: it must contain no where, having or order by, and must match
' every pattern in MeanStatements, a count of 顧客.顧客id and a group by on 顧客.区分; SaveInner saves the
' query. VerifyInner confirms the query exists, finds its QueryDef by name and reads the SQL
' property. It lowercases the text and tests it with plain substring searches and Regex.IsMatch.
' The first QueryDef with the matching name decides the result.
Imports Microsoft.Office.Interop
Imports System.Text.RegularExpressions
Imports Zalrovan.Mos.Core

''' <summary>
''' クエリ（グループ）検証クラス（3_14_01）
''' </summary>
Public Class Verifier3_14_01
    Inherits AbstractAccessVerifier

    Private Const QueryName As String = "区分別顧客数"

    ''' <summary>
    ''' Brackets around the field names are optional in each pattern, and the text is lowercase to
    ''' match the lowercased SQL; the unescaped dot matches any single character, including the
    ''' literal dot between table and field.
    ''' </summary>
    Private Shared MeanStatements As List(Of String) = New List(Of String)(New String() {
        "count\(顧客.\[?顧客id\]?\)",
        "group by 顧客.\[?区分\]?"})

    ''' <summary>
    ''' データを保存します。
    ''' </summary>
    Protected Overrides Sub SaveInner()
        Me.WorkOfficeManager.DoCmdSave(Access.AcObjectType.acQuery, Me.QueryName)
    End Sub

    ''' <summary>
    ''' 内部検証ロジックを実装します。
    ''' </summary>
    ''' <returns>検証結果に成功した場合、true。それ以外の場合、false。</returns>
    Protected Overrides Function VerifyInner() As Boolean
        ' クエリの存在チェック
        If Not Me.WorkOfficeManager.IsExistsQuery(Me.QueryName) Then
            Return False
        End If

        Dim app = Me.WorkOfficeManager.Application
        Dim database As Access.Dao.Database = Nothing
        Dim queryDefs As Access.Dao.QueryDefs = Nothing
        Dim queryDef As Access.Dao.QueryDef = Nothing
        Dim properties As Access.Dao.Properties = Nothing
        Dim sqlProperty As Access.Dao.Property = Nothing

        Try
            database = app.CurrentDb
            queryDefs = database.QueryDefs

            Dim result = False
            Dim count = queryDefs.Count - 1
            For i As Integer = 0 To count
                queryDef = Nothing
                Try
                    queryDef = queryDefs(i)
                    If Not Me.QueryName.Equals(queryDef.Name) Then
                        Continue For
                    End If

                    properties = Nothing
                    sqlProperty = Nothing
                    Try
                        properties = queryDef.Properties
                        sqlProperty = properties("SQL")
                        ' Lowercasing makes the keyword and pattern checks case-insensitive; for
                        ' example, GROUP BY and Group By both become group by.
                        Dim querySql As String = CType(sqlProperty.Value, String).ToLower

                        ' These are substring tests on the whole SQL text, so the word appearing
                        ' anywhere, even inside a name, rejects the query. This Continue For
                        ' targets the QueryDef loop, so result stays False unless a later QueryDef
                        ' with the same name passes.
                        If querySql.Contains("where") Then
                            Continue For
                        End If

                        If querySql.Contains("having") Then
                            Continue For
                        End If

                        If querySql.Contains("order by") Then
                            Continue For
                        End If

                        Dim index As Integer = 0
                        ' Each pattern that matches adds one to index; the Continue For here only
                        ' moves on to the next pattern.
                        For Each str As String In MeanStatements
                            If Not Regex.IsMatch(querySql, str) Then
                                Continue For
                            Else
                                index += 1
                            End If
                        Next

                        ' With two patterns, index must reach 2; for example, SQL with the count
                        ' but no group by gives 1 and result False. Exit For ends the search after
                        ' the first name match, whichever way it turned out.
                        result = MeanStatements.Count = index
                        Exit For
                    Finally
                        ' These Finally blocks also run on Continue For and Exit For, releasing
                        ' the SQL property, its collection and then the QueryDef.
                        Access15Manager.ComObjectRelease(sqlProperty)
                        sqlProperty = Nothing
                        Access15Manager.ComObjectRelease(properties)
                        properties = Nothing
                    End Try
                Finally
                    Access15Manager.ComObjectRelease(queryDef)
                    queryDef = Nothing
                End Try
            Next

            Return result
        Finally
            Access15Manager.ComObjectRelease(queryDefs)
            queryDefs = Nothing
            Access15Manager.ComObjectRelease(database)
            database = Nothing
        End Try
    End Function
End Class
