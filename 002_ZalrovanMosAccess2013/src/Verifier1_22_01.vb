' Checks the count column of the 部署集計 query in two ways. VerifyInner requires that the SQL has no
' WHERE, HAVING or ORDER BY. It also requires that the count column shows as 予約件数, either through
' the Caption of field 会議室NOのカウント or by a field named 予約件数. VerifyInnerMistake, overridden
' together with IsNeedMistakeCheckAtReal returning True, requires the grouping and count in the
' SQL. It also requires that the count field's Description, Format, InputMask and DecimalPlaces
' are all empty.
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop.Access
Imports Zalrovan.Mos.Core

Public Class Verifier1_22_01
    Inherits AbstractAccessVerifier

    Private Const QueryName As String = "部署集計"
    Private Const FieldName As String = "会議室NOのカウント"
    Private Const MeanTitle As String = "予約件数"

    Protected Overrides ReadOnly Property IsNeedMistakeCheckAtReal As Boolean
        Get
            Return True
        End Get
    End Property

    Protected Overrides Sub SaveInner()
    End Sub

    Protected Overrides Function VerifyInner() As Boolean
        ' Returns False while the query is reported loaded.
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

                    ' Case-sensitive substring tests on the raw SQL. Any of the three keywords
                    ' rejects this query and moves on to the next one.
                    If queryDef.SQL.Contains("WHERE") Then Continue For
                    If queryDef.SQL.Contains("HAVING") Then Continue For
                    If queryDef.SQL.Contains("ORDER BY") Then Continue For

                    Dim fields As Dao.Fields = Nothing
                    Try
                        fields = queryDef.Fields
                        Dim field As Dao.Field = Nothing
                        Try
                            ' The Catch handles both a missing 会議室NOのカウント field and a failure
                            ' inside GetPropertyValue, and it then requires a field named 予約件数. If
                            ' that lookup also raises, the error leaves the method after the
                            ' Finally blocks. For example, SQL with Count(会議室予約.会議室NO) AS 予約件数 has
                            ' no 会議室NOのカウント field, so the fallback finds 予約件数 and passes.
                            Try
                                field = fields(FieldName)
                                Dim verifiedTitle As String = GetPropertyValue(field, "Caption")
                                ' A found field whose Caption differs from 予約件数 skips to the next
                                ' query without trying the fallback.
                                If Not MeanTitle.Equals(verifiedTitle) Then Continue For
                            Catch ex As Exception
                                field = fields(MeanTitle)
                            End Try
                            queryVerified = True
                            Exit For
                        Finally
                            Access15Manager.ComObjectRelease(field)
                            field = Nothing
                        End Try
                    Finally
                        Access15Manager.ComObjectRelease(fields)
                        fields = Nothing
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

    ''' <summary>
    ''' Fields is taken before the SQL tests, so an early Return False still passes through the
    ''' Finally that releases it.
    ''' </summary>
    Protected Overrides Function VerifyInnerMistake() As Boolean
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

                    Dim fields As Dao.Fields = Nothing
                    Dim field As Dao.Field = Nothing

                    Try
                        fields = queryDef.Fields

                        ' Uppercased so the patterns match however the keywords are cased.
                        ' Japanese characters are unchanged.
                        Dim strSql As String = queryDef.SQL.ToUpper
                        ' Any mismatch returns False at once instead of trying another query. [^
                        ' ]* allows a prefix without spaces, so GROUP BY 社員.部署名 and
                        ' COUNT(会議室予約.会議室NO) both match.
                        If Not Regex.IsMatch(strSql, "GROUP BY [^ ]*部署名") Then Return False
                        If Not Regex.IsMatch(strSql, "COUNT\([^ ]*会議室NO\)") Then Return False

                        ' Same fallback as in VerifyInner, but without the Caption test.
                        Try
                            field = fields(FieldName)
                        Catch ex As Exception
                            field = fields(MeanTitle)
                        End Try
                        Dim propEntryNotation As String = GetPropertyValue(field, "Description")
                        Dim propDisplayFormat As String = GetPropertyValue(field, "Format")
                        Dim propInputMask As String = GetPropertyValue(field, "InputMask")
                        Dim propUpToDecimal As String = GetPropertyValue(field, "DecimalPlaces")

                        ' Any of the four properties that comes back non-empty, such as a Format
                        ' set on the field, rejects this query and moves on to the next one.
                        If Not String.IsNullOrEmpty(propEntryNotation) Then Continue For
                        If Not String.IsNullOrEmpty(propDisplayFormat) Then Continue For
                        If Not String.IsNullOrEmpty(propInputMask) Then Continue For
                        If Not String.IsNullOrEmpty(propUpToDecimal) Then Continue For

                        queryVerified = True
                        Exit For
                    Finally
                        Access15Manager.ComObjectRelease(field)
                        field = Nothing

                        Access15Manager.ComObjectRelease(fields)
                        fields = Nothing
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
