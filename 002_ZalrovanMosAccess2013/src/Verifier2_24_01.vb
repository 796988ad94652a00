Imports Zalrovan.Mos.Core
Imports Zalrovan.Mos.Core.Access15Manager

Imports Microsoft.Office.Interop

Imports Microsoft.Office.Interop.Access.Dao

''' <summary>
''' Passes when the SQL of the query named QueryName contains both MeanFilter and MeanOrderBy as
''' exact, case-sensitive substrings. Their position and order within the SQL are not checked.
''' </summary>
Public Class Verifier2_24_01
    Inherits AbstractAccessVerifier

    ''' <summary>
    ''' Matched against each QueryDef name by ordinal String.Equals, so the name must match exactly.
    ''' </summary>
    Private Const QueryName As String = "コンピュータ講座抽出"
    ''' <summary>
    ''' Once the doubled quotes are unescaped, the asterisks and Excel sit inside double quotes.
    ''' Contains does no pattern matching, so the asterisks are compared as literal characters.
    ''' </summary>
    Private Const MeanFilter As String = "(講座.講座名) Like ""*Excel*"""
    ''' <summary>
    ''' "ORDER BY 申込.申込日 DESC" still contains this text, but "ORDER BY 講座.講座名, 申込.申込日" does not.
    ''' </summary>
    Private Const MeanOrderBy As String = "ORDER BY 申込.申込日"

    Protected Overrides Sub SaveInner()
        WorkOfficeManager.DoCmdSave(Access.AcObjectType.acQuery, QueryName)
    End Sub

    Protected Overrides Function VerifyInner() As Boolean
        ' A missing query returns False without opening the database.
        If Not WorkOfficeManager.IsExistsQuery(QueryName) Then
            Return False
        End If

        Dim app As Access.Application = WorkOfficeManager.Application

        ' Kept outside the Try so the outer Finally sees whatever was assigned, including Nothing.
        Dim db As Database = Nothing
        Dim qds As QueryDefs = Nothing
        Try
            db = app.CurrentDb
            qds = db.QueryDefs

            Dim result As Boolean = False
            ' With zero QueryDefs the loop never runs and False is returned.
            For index As Integer = 0 To qds.Count - 1
                Dim qd As QueryDef = Nothing
                Try
                    ' Released by the Finally below on every path, including Continue For for
                    ' names that don't match.
                    qd = qds(index)

                    ' Only the query whose name equals QueryName has its SQL examined.
                    If Not QueryName.Equals(qd.Name) Then
                        Continue For
                    End If

                    Dim props As Properties = Nothing
                    Dim sqlProp As [Property] = Nothing
                    Try
                        props = qd.Properties()
                        sqlProp = props("SQL")
                        Dim sql As String = sqlProp.Value

                        ' If either text is missing, this query is skipped and result stays False.
                        If Not sql.Contains(MeanFilter) Then
                            Continue For
                        End If
                        If Not sql.Contains(MeanOrderBy) Then
                            Continue For
                        End If

                        ' Reached only when both substrings occur in the same query's SQL.
                        result = True
                        Exit For
                    Finally
                        ' The property is released before its collection, the same child-first
                        ' order used for qds and db below.
                        ComObjectRelease(sqlProp)
                        ComObjectRelease(props)
                    End Try
                Finally
                    ComObjectRelease(qd)
                End Try
            Next

            ' The outer Finally still runs after this Return, so qds and db are released whether
            ' the check passes or fails.
            Return result
        Finally
            ComObjectRelease(qds)
            ComObjectRelease(db)
        End Try
    End Function

End Class
