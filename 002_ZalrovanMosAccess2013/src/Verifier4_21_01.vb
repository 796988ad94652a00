' Checks that the query ツアー別顧客抽出 outputs exactly five fields in this order: コース名 from ツアー, 顧客ID,
' 氏名 and 都道府県 from 顧客情報, and 人数 from 予約. VerifyInner opens the query through DAO and rejects any
' field count other than FiledsCount. It then counts the fields whose source table, name and
' position all match, and passes only when all five count. Exceptions become False, and the
' Finally block releases the DAO objects innermost first.
Imports System.Collections.Generic
Imports Zalrovan.Mos.Core
Imports Microsoft.Office.Interop.Access.Dao

Public Class Verifier4_21_01
    Inherits AbstractAccessVerifier

    Private Const QueryName As String = "ツアー別顧客抽出"

    ''' <summary>
    ''' Only membership in this list is tested, so its order has no effect on the field order check.
    ''' </summary>
    Private Shared ReadOnly TableNames As List(Of String) = _
        New List(Of String)(New String() {"ツアー", "顧客情報", "予約"})

    Private _FieldNames As Dictionary(Of String, List(Of String))
    Private _FieldNamesOrder As List(Of String)

    Private ReadOnly Property FieldNames() As Dictionary(Of String, List(Of String))
        Get
            If _FieldNames Is Nothing Then
                _FieldNames = New Dictionary(Of String, List(Of String))
                _FieldNames.Add("ツアー", New List(Of String)(New String() {"コース名"}))
                _FieldNames.Add("顧客情報", New List(Of String)(New String() {"顧客ID", "氏名", "都道府県"}))
                _FieldNames.Add("予約", New List(Of String)(New String() {"人数"}))
            End If
            Return _FieldNames
        End Get
    End Property

    ''' <summary>
    ''' Joins the lists in the dictionary's enumeration order. With entries returned as added, this
    ''' is コース名, 顧客ID, 氏名, 都道府県, 人数.
    ''' </summary>
    Private ReadOnly Property FieldNamesOrder() As List(Of String)
        Get
            If _FieldNamesOrder Is Nothing Then
                _FieldNamesOrder = New List(Of String)
                For Each of1 In FieldNames
                    _FieldNamesOrder.AddRange(of1.Value)
                Next
            End If
            Return _FieldNamesOrder
        End Get
    End Property

    Private ReadOnly Property FiledsCount() As Integer
        Get
            ' Computed once per instance with -1 as the unset marker: 1 + 3 + 1 = 5.
            Static result As Integer = -1
            If result = -1 Then
                result = 0
                For Each of1 In FieldNames
                    result += of1.Value.Count
                Next
            End If
            Return result
        End Get
    End Property

    Protected Overrides Sub SaveInner()
        WorkOfficeManager.DoCmdSave(Microsoft.Office.Interop.Access.AcObjectType.acQuery, QueryName)
    End Sub
    Protected Overrides Function VerifyInner() As Boolean
        Dim fApp = WorkOfficeManager.Application

        Dim fDbase As Microsoft.Office.Interop.Access.Dao.Database = Nothing
        Dim fQueryDefs As Microsoft.Office.Interop.Access.Dao.QueryDefs = Nothing
        Dim fQueryDef As Microsoft.Office.Interop.Access.Dao.QueryDef = Nothing

        Dim fFields As Microsoft.Office.Interop.Access.Dao.Fields = Nothing
        Dim f As Microsoft.Office.Interop.Access.Dao.Field

        Try
            fDbase = fApp.CurrentDb()
            fQueryDefs = fDbase.QueryDefs

            If WorkOfficeManager.IsExistsQuery(QueryName) = False Then
                Return False
            End If

            fQueryDef = fQueryDefs(QueryName)
            fFields = fQueryDef.Fields

            ' Because the count must be exactly 5, index i in the loop always falls inside
            ' FieldNamesOrder.
            If fFields.Count <> FiledsCount Then
                Return False
            End If

            f = Nothing
            Dim n = 0
            For i = 0 To fFields.Count - 1
                Try
                    f = fFields(i)

                    ' Each Continue For still runs the Finally that releases f but skips n += 1.
                    ' Checking the table first keeps the FieldNames lookup on a known key.
                    If TableNames.Contains(f.SourceTable) = False Then
                        Continue For
                    End If

                    If FieldNames(f.SourceTable).Contains(f.Name) = False Then
                        Continue For
                    End If

                    ' Position check: a query with the right five fields but 氏名 placed before 顧客ID
                    ' misses at i = 1 and 2, leaving n = 3 and failing.
                    If FieldNamesOrder.Item(i).Equals(f.Name) = False Then
                        Continue For
                    End If
                Finally
                    Access15Manager.ComObjectRelease(f)
                    f = Nothing
                End Try
                n += 1
            Next

            If n <> FiledsCount Then
                Return False
            End If

            Return True
        Catch ex As Exception
            Return False
        Finally
            Access15Manager.ComObjectRelease(fFields)
            fFields = Nothing

            Access15Manager.ComObjectRelease(fQueryDef)
            fQueryDef = Nothing

            Access15Manager.ComObjectRelease(fQueryDefs)
            fQueryDefs = Nothing

            Access15Manager.ComObjectRelease(fDbase)
            fDbase = Nothing
        End Try
    End Function
End Class
