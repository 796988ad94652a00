' Checks that the 大会議室抽出 query outputs exactly the expected columns, from the expected tables, in
' the expected order. FieldNames maps each source table to its expected column names.
' FieldNamesOrder flattens those lists into the order that output columns are compared against,
' and FiledsCount is their total. VerifyInner walks the database's QueryDefs and, for the query
' with that name, checks the count, source table, membership and position of each field. SaveInner
' saves the query through WorkOfficeManager.
Imports Microsoft.Office.Interop.Access
Imports Zalrovan.Mos.Core

Public Class Verifier1_17_01
    Inherits AbstractAccessVerifier

    Private Const QueryName As String = "大会議室抽出"

    ''' <summary>
    ''' Allowed SourceTable values. A field from any other table is not counted.
    ''' </summary>
    Private Shared ReadOnly TableNames As List(Of String) = New List(Of String)({"会議室", "社員", "会議室予約"})

    ''' <summary>
    ''' Built once on first access and cached in _fieldNames. Each list gives the column names that
    ''' may come from that table.
    ''' </summary>
    Private ReadOnly Property FieldNames As Dictionary(Of String, List(Of String))
        Get
            If _fieldNames Is Nothing Then
                _fieldNames = New Dictionary(Of String, List(Of String))
                _fieldNames.Add("会議室", New List(Of String)({"会議室NO", "会議室名"}))
                _fieldNames.Add("社員", New List(Of String)({"部署名"}))
                _fieldNames.Add("会議室予約", New List(Of String)({"使用日"}))
            End If
            Return _fieldNames
        End Get
    End Property
    Private _fieldNames As Dictionary(Of String, List(Of String))

    ''' <summary>抽出したフィールドを順番にまとめたリスト</summary>
    Private ReadOnly Property FieldNamesOrder As List(Of String)
        Get
            ' Joins the per-table lists in the dictionary's enumeration order. With entries
            ' enumerated as added, this gives 会議室NO, 会議室名, 部署名, 使用日, so FiledsCount is 4.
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

    Private ReadOnly Property FiledsCount As Integer
        Get
            Return FieldNamesOrder.Count
        End Get
    End Property

    ' ======================================================================
    ' 基底クラス・抽象メソッドの実装
    ' ======================================================================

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
            ' Queries with other names are skipped. queryVerified stays False if no query with
            ' this name passes.
            For indexQ As Integer = 0 To queryDefs.Count - 1 Step 1
                Dim queryDef As Dao.QueryDef = Nothing
                Try
                    queryDef = queryDefs(indexQ)
                    If Not QueryName.Equals(queryDef.Name) Then Continue For

                    Dim fields As Dao.Fields = Nothing
                    Try
                        fields = queryDef.Fields
                        ' A query whose output column count differs from FiledsCount moves on to
                        ' the next query before any field is examined.
                        If Not fields.Count = FiledsCount Then Continue For

                        Dim field As Dao.Field = Nothing
                        Try
                            Dim fieldsVerifiedCount As Integer = 0
                            For indexF As Integer = 0 To fields.Count - 1 Step 1
                                ' Releases the previous pass's field before fetching the next. The
                                ' Finally below releases the last one.
                                If field IsNot Nothing Then Access15Manager.ComObjectRelease(field)
                                field = fields(indexF)
                                ' A field is counted only if it passes all three tests. For
                                ' example, 部署名 from 社員 in the third position counts, but placed
                                ' second it fails the position test. The tally then falls short of
                                ' 4 and the query is not accepted.
                                If Not TableNames.Contains(field.SourceTable) Then Continue For
                                If Not FieldNames(field.SourceTable).Contains(field.Name) Then Continue For
                                If Not FieldNamesOrder(indexF).Equals(field.Name) Then Continue For

                                fieldsVerifiedCount += 1
                            Next

                            ' Exit For leaves the query loop, and the nested Finally blocks
                            ' release field, fields and queryDef on the way out.
                            If fieldsVerifiedCount = FiledsCount Then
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
