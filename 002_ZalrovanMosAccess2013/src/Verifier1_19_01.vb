' Checks the filter and sort of the 大会議室抽出 query by searching its SQL property text. The WHERE
' clause may take either of two forms that select rooms A-1F or D-3F. The text must also sort by
' 会議室予約.使用日. The check returns False while the query is reported loaded, and SaveInner saves
' nothing.
Imports Microsoft.Office.Interop.Access
Imports Zalrovan.Mos.Core

Public Class Verifier1_19_01
    Inherits AbstractAccessVerifier

    Private Const QueryName As String = "大会議室抽出"

    ''' <summary>
    ''' The two accepted WHERE forms are separately parenthesized OR conditions, or one group joined
    ''' with Or. Each must be followed by CRLF, so the clause has to end its line. Doubled quotes in
    ''' the literal become single quote characters in the compared text.
    ''' </summary>
    Private Shared ReadOnly MeanFilters As List(Of String) = New List(Of String)({"WHERE (((会議室.会議室NO)=""A-1F"")) OR (((会議室.会議室NO)=""D-3F""))" & vbCrLf, _
                                                                                                                   "WHERE (((会議室.会議室NO)=""A-1F"" Or (会議室.会議室NO)=""D-3F""))" & vbCrLf})
    ''' <summary>
    ''' Needs the semicolon and CRLF directly after 使用日, so a sort such as 使用日 DESC does not match.
    ''' </summary>
    Private Shared ReadOnly MeanOrderBy As String = "ORDER BY 会議室予約.使用日;" & vbCrLf

    Protected Overrides Sub SaveInner()
    End Sub

    Protected Overrides Function VerifyInner() As Boolean
        If WorkOfficeManager.IsLoadedQuery(QueryName) Then Return False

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
                    Dim sqlText As String = Nothing
                    Dim filterVerified As Boolean = False
                    Try
                        properties = queryDef.Properties
                        prop = properties("SQL")
                        sqlText = CStr(prop.Value)

                        filterVerified = False
                        ' Keeps looping after a hit, and any one match sets filterVerified. For
                        ' example, text holding the single-group Or form, then CRLF, then ORDER BY
                        ' 会議室予約.使用日; and CRLF matches the second filter and passes.
                        For Each filter As String In MeanFilters
                            If Not sqlText.Contains(filter) Then Continue For
                            filterVerified = True
                        Next
                        If Not filterVerified Then Continue For 'NOTE:クエリ中にMeanFiltersの要素のいずれかがあれば保存よし

                        ' Both tests must hold for the same query before queryVerified is set.
                        If Not sqlText.Contains(MeanOrderBy) Then Continue For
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
