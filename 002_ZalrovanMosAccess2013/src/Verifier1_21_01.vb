' Checks that the 部署集計 query counts 会議室予約.会議室NO and groups by 社員.部署名. It lowercases the query's
' SQL text and searches it for both fragments. Only the first query with that name decides the
' result. SaveInner saves the query through WorkOfficeManager.
Imports Microsoft.Office.Interop.Access
Imports Zalrovan.Mos.Core

Public Class Verifier1_21_01
    Inherits AbstractAccessVerifier

    Private Const QueryName As String = "部署集計"

    ''' <summary>
    ''' Written in lowercase because the SQL is lowercased before comparison, so Count(会議室予約.会議室NO)
    ''' and GROUP BY 社員.部署名 match in any letter case.
    ''' </summary>
    Private Shared ReadOnly MeanStatements As List(Of String) = New List(Of String)({"count(会議室予約.会議室no)", "group by 社員.部署名"})

    Protected Overrides Sub SaveInner()
        WorkOfficeManager.DoCmdSave(Microsoft.Office.Interop.Access.AcObjectType.acQuery, QueryName)
    End Sub

    Protected Overrides Function VerifyInner() As Boolean

        Dim app As Microsoft.Office.Interop.Access.Application = WorkOfficeManager.Application

        Dim db As Dao.Database = Nothing
        Dim queryDefs As Dao.QueryDefs = Nothing

        Try
            db = app.CurrentDb
            queryDefs = db.QueryDefs

            Dim queryVerified As Boolean = False
            For Index As Integer = 0 To queryDefs.Count - 1 Step 1
                Dim queryDef As Dao.QueryDef = Nothing
                Try
                    queryDef = queryDefs(Index)
                    If Not QueryName.Equals(queryDef.Name) Then Continue For

                    Dim properties As Dao.Properties = Nothing
                    Dim prop As Dao.Property = Nothing
                    Dim strSql As String = Nothing

                    Try
                        properties = queryDef.Properties
                        prop = properties("SQL")
                        strSql = CType(prop.Value, String).ToLower

                        ' Counts how many fragments appear, and all must appear. For example, SQL
                        ' with GROUP BY 社員.部署名 but Count(*) scores 1 of 2 and fails.
                        Dim statementVerified As Integer = 0
                        For Each statement As String In MeanStatements
                            If Not strSql.Contains(statement) Then Continue For
                            statementVerified += 1
                        Next
                        ' Exit For follows whatever the outcome, so a failed match is not retried
                        ' on another query.
                        queryVerified = (MeanStatements.Count = statementVerified)
                        'NOTE:クエリ中にMeanStatementsの要素のすべてがなければ保存失敗
                        Exit For
                    Finally
                        Access15Manager.ComObjectRelease(prop)
                        prop = Nothing

                        Access15Manager.ComObjectRelease(properties)
                        properties = Nothing
                    End Try

                Finally
                    Access15Manager.ComObjectRelease(queryDef)
                    queryDef = Nothing
                End Try
            Next

            Return queryVerified
        Finally
            Access15Manager.ComObjectRelease(queryDefs)
            queryDefs = Nothing
            Access15Manager.ComObjectRelease(db)
            db = Nothing
        End Try

    End Function

End Class
