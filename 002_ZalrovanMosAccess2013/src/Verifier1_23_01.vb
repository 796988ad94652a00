' Checks that the open Access database holds a saved query named QueryName whose output columns
' are exactly the four table and field pairs in FieldNames, in that order. VerifyInner returns
' False at once when IsLoadedQuery reports the query as loaded. Otherwise it walks the DAO
' QueryDefs collection, and for the query with the matching name it compares each field's
' SourceTable and Name with the expected pair at the current position. Each COM object taken from
' Access is passed to Access15Manager.ComObjectRelease in Finally blocks, innermost first, so it
' is let go even when Continue For or Exit For leaves a block early. SaveInner writes nothing
' back.
Imports Zalrovan.Mos.Core

Public Class Verifier1_23_01
    Inherits AbstractAccessVerifier

    Private Const QueryName As String = "会議室利用状況"

    Public Sub New()
    End Sub

    Protected Overrides Sub SaveInner()
    End Sub


    Private Shared ReadOnly TableNames As New List(Of String)({"会議室", "社員", "会議室予約"})

    ''' <summary>
    ''' Built on first read and cached in p. The list order is the column order the query must have.
    ''' </summary>
    Private ReadOnly Property FieldNames As List(Of KeyValuePair(Of String, String))
        Get
            If p Is Nothing Then
                p = New List(Of KeyValuePair(Of String, String))
                p.Add(New KeyValuePair(Of String, String)("会議室", "会議室名"))
                p.Add(New KeyValuePair(Of String, String)("社員", "部署名"))
                p.Add(New KeyValuePair(Of String, String)("会議室予約", "使用日"))
                p.Add(New KeyValuePair(Of String, String)("会議室予約", "予約日"))
            End If
            Return p
        End Get
    End Property

    Private p As List(Of KeyValuePair(Of String, String))

    Protected Overrides Function VerifyInner() As Boolean

        ' A query reported as loaded ends the check with False before any Access object is
        ' touched.
        If WorkOfficeManager.IsLoadedQuery(QueryName) Then Return False

        Dim objApp As Microsoft.Office.Interop.Access.Application = WorkOfficeManager.Application
        Dim objDB As Microsoft.Office.Interop.Access.Dao.Database = Nothing
        Dim objQDFx As Microsoft.Office.Interop.Access.Dao.QueryDefs = Nothing

        Try
            objDB = objApp.CurrentDb()

            objQDFx = objDB.QueryDefs()

            Dim result As Boolean = False
            For i As Integer = 0 To objQDFx.Count - 1
                Dim objQDF As Microsoft.Office.Interop.Access.Dao.QueryDef = Nothing
                Try
                    objQDF = objQDFx.Item(i)
                    If Not QueryName.Equals(objQDF.Name) Then Continue For

                    Dim objFields As Microsoft.Office.Interop.Access.Dao.Fields = Nothing
                    Try
                        objFields = objQDF.Fields
                        ' Continue For here moves on to the next query definition, so a query with
                        ' more or fewer than four columns can never pass.
                        If objFields.Count <> FieldNames.Count Then Continue For

                        Dim objFFx As Microsoft.Office.Interop.Access.Dao.Field = Nothing
                        Try
                            Dim index As Integer = 0

                            For fi As Integer = 0 To objFields.Count - 1
                                ' The field from the previous pass is released before the next one
                                ' replaces it; the Finally below releases the last one.
                                If objFFx IsNot Nothing Then Access15Manager.ComObjectRelease(objFFx)
                                objFFx = objFields.Item(fi)
                                Dim tableName As String = FieldNames(index).Key
                                Dim fieldName As String = FieldNames(index).Value
                                ' A mismatch skips the column without advancing index. The column
                                ' count already equals FieldNames.Count, so one wrong column
                                ' leaves index below 4 and the query fails.
                                If Not tableName.Equals(objFFx.SourceTable) Then Continue For
                                If Not fieldName.Equals(objFFx.Name) Then Continue For
                                index += 1
                            Next

                            ' All four pairs matched in order. Exit For leaves the query loop, and
                            ' the Finally blocks still release the field, fields and query
                            ' objects.
                            If index = FieldNames.Count Then
                                result = True
                                Exit For
                            End If
                        Finally
                            Access15Manager.ComObjectRelease(objFFx)
                            objFFx = Nothing
                        End Try
                    Finally
                        Access15Manager.ComObjectRelease(objFields)
                        objFields = Nothing
                    End Try
                Finally
                    Access15Manager.ComObjectRelease(objQDF)
                    objQDF = Nothing
                End Try
            Next

            Return result
        Finally
            Access15Manager.ComObjectRelease(objQDFx)
            objQDFx = Nothing
            Access15Manager.ComObjectRelease(objDB)
            objDB = Nothing
        End Try

    End Function

End Class
