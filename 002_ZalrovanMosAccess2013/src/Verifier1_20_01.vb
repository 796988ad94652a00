' Checks the columns of the 部署集計 query against one of two expected layouts. The first expects 部署名
' from 社員 followed by 会議室NO from 会議室予約. The second expects 部署名 followed by a column named
' 会議室NOのカウント whose SourceTable is the empty string. VerifyInner accepts only the first layout and
' VerifyRealInner accepts either, both through IsValidQuery, which walks the database's QueryDefs.
' Each layout has a lazily built dictionary, a flattened ordered list and a count derived from
' that list.
Imports Microsoft.Office.Interop.Access
Imports Zalrovan.Mos.Core

Public Class Verifier1_20_01
    Inherits AbstractAccessVerifier

    Private Const QueryName As String = "部署集計"

    ''' <summary>
    ''' First layout: expected column names per source table, built on first access and cached in
    ''' _fieldNames.
    ''' </summary>
    Private ReadOnly Property FieldNames As Dictionary(Of String, List(Of String))
        Get
            If _fieldNames Is Nothing Then
                _fieldNames = New Dictionary(Of String, List(Of String))
                _fieldNames.Add("社員", New List(Of String)({"部署名"}))
                _fieldNames.Add("会議室予約", New List(Of String)({"会議室NO"}))
            End If
            Return _fieldNames
        End Get
    End Property
    Private _fieldNames As Dictionary(Of String, List(Of String))
    ''' <summary>
    ''' Second layout. The empty-string key matches only a field whose SourceTable equals the empty
    ''' string.
    ''' </summary>
    Private ReadOnly Property FieldNamesReal As Dictionary(Of String, List(Of String))
        Get
            If _fieldNamesReal Is Nothing Then
                _fieldNamesReal = New Dictionary(Of String, List(Of String))
                _fieldNamesReal.Add("社員", New List(Of String)({"部署名"}))
                _fieldNamesReal.Add("", New List(Of String)({"会議室NOのカウント"}))
            End If
            Return _fieldNamesReal
        End Get
    End Property
    Private _fieldNamesReal As Dictionary(Of String, List(Of String))

    ''' <summary>抽出したフィールドを順番にまとめたリスト</summary>
    Private ReadOnly Property FieldNamesOrder As List(Of String)
        Get
            ' Flattens FieldNames in the dictionary's enumeration order into the positions that
            ' fields are compared against, e.g. 部署名 at index 0 and 会議室NO at index 1.
            If _fieldNamesOrder Is Nothing Then
                _fieldNamesOrder = New List(Of String)
                For Each fieldNamesTable As KeyValuePair(Of String, List(Of String)) In FieldNames
                    _fieldNamesOrder.AddRange(fieldNamesTable.Value)
                Next
            End If
            Return _fieldNamesOrder
        End Get
    End Property
    Private _fieldNamesOrder As List(Of String)

    ''' <summary>Realの場合の抽出したフィールドを順番にまとめたリスト</summary>
    Private ReadOnly Property FieldNamesOrderReal As List(Of String)
        Get
            ' Same flattening for the second layout: 部署名 at index 0 and 会議室NOのカウント at index 1.
            If _fieldNamesOrderReal Is Nothing Then
                _fieldNamesOrderReal = New List(Of String)
                For Each fieldNamesTable As KeyValuePair(Of String, List(Of String)) In FieldNamesReal
                    _fieldNamesOrderReal.AddRange(fieldNamesTable.Value)
                Next
            End If
            Return _fieldNamesOrderReal
        End Get
    End Property
    Private _fieldNamesOrderReal As List(Of String)

    ''' <summary>
    ''' With the entries shown, FieldsCount and FieldsCountReal are both 2.
    ''' </summary>
    Private ReadOnly Property FieldsCount As Integer
        Get
            Return FieldNamesOrder.Count
        End Get
    End Property
    Private ReadOnly Property FieldsCountReal As Integer
        Get
            Return FieldNamesOrderReal.Count
        End Get
    End Property

    Protected Overrides Sub SaveInner()
        WorkOfficeManager.DoCmdSave(Microsoft.Office.Interop.Access.AcObjectType.acQuery, QueryName)
    End Sub

    Protected Overrides Function VerifyInner() As Boolean
        Return IsValidQuery(FieldsCount, FieldNames, FieldNamesOrder)
    End Function

    ''' <summary>
    ''' OrElse walks QueryDefs a second time only when the first layout fails.
    ''' </summary>
    Protected Overrides Function VerifyRealInner() As Boolean
        Return IsValidQuery(FieldsCount, FieldNames, FieldNamesOrder) OrElse IsValidQuery(FieldsCountReal, FieldNamesReal, FieldNamesOrderReal)
    End Function

    ''' <summary>
    ''' Returns True when the query named QueryName has fieldCount output columns that match. A
    ''' field is counted only if its SourceTable is a key of fieldNamesDict, its name is listed
    ''' under that key, and its name equals orderedFieldNames at the same index.
    ''' </summary>
    Private Function IsValidQuery(fieldCount As Integer, fieldNamesDict As Dictionary(Of String, List(Of String)), orderedFieldNames As List(Of String)) As Boolean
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

                    Dim fields As Dao.Fields = Nothing
                    Try
                        fields = queryDef.Fields
                        ' A column count other than fieldCount moves on to the next query.
                        If Not fields.Count = fieldCount Then Continue For

                        Dim field As Dao.Field = Nothing
                        Try
                            Dim fieldsVerifiedCount As Integer = 0
                            For indexF As Integer = 0 To fields.Count - 1 Step 1
                                ' Releases the previous pass's field before the next fetch. The
                                ' Finally below releases the one left after the loop.
                                Access15Manager.ComObjectRelease(field)
                                field = fields(indexF)
                                If Not fieldNamesDict.Keys.Contains(field.SourceTable) Then Continue For
                                If Not fieldNamesDict(field.SourceTable).Contains(field.Name) Then Continue For
                                If Not orderedFieldNames(indexF).Equals(field.Name) Then Continue For

                                fieldsVerifiedCount += 1
                            Next

                            ' The tally is compared with FieldsCount, which is 2, as is
                            ' FieldsCountReal. For example, fields 部署名 (from 社員) and 会議室NOのカウント
                            ' (empty SourceTable) score 1 under the first layout, because the
                            ' empty string is not a key there. They score 2 under the second
                            ' layout.
                            If fieldsVerifiedCount = FieldsCount Then
                                queryVerified = True
                                Exit For
                            End If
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
End Class
