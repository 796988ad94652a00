' Checks that the saved SQL of the 大会議室抽出 query contains the expected join between 会議室 and 会議室予約.
' VerifyInner walks the database's QueryDefs, reads the SQL property of the query with that name,
' and does a plain substring test. SaveInner saves the query through WorkOfficeManager.
Imports Microsoft.Office.Interop.Access
Imports Zalrovan.Mos.Core

Public Class Verifier1_18_01
    Inherits AbstractAccessVerifier

    Private Const QueryName As String = "大会議室抽出"
    ''' <summary>
    ''' Matched as an exact, case-sensitive substring, so table order, spacing and both sides of the
    ''' equals sign must agree. A join written as 会議室予約 INNER JOIN 会議室 ON ... fails.
    ''' </summary>
    Private Const ExpectedValue As String = "会議室 INNER JOIN 会議室予約 ON 会議室.会議室NO = 会議室予約.会議室NO"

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
            For indexQ As Integer = 0 To queryDefs.Count - 1 Step 1
                Dim queryDef As Dao.QueryDef = Nothing
                Try
                    queryDef = queryDefs(indexQ)
                    If Not QueryName.Equals(queryDef.Name) Then Continue For

                    Dim properties As Dao.Properties = Nothing
                    Dim prop As Dao.Property = Nothing

                    Try
                        properties = queryDef.Properties
                        prop = properties("SQL")

                        ' prop.Value is converted to String implicitly on assignment.
                        Dim strSql As String = prop.Value
                        ' If the text is missing, the loop moves on to the next query, and
                        ' queryVerified stays False unless a later query of the same name passes.
                        If Not strSql.Contains(ExpectedValue) Then Continue For
                        queryVerified = True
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
