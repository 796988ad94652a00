' Checks that the saved query おすすめツアー抽出 outputs exactly the nine listed fields of table ツアー, in
' any order. VerifyInner opens the query definition through DAO on the current database and
' compares its field count with FiledsCount. It then walks the fields and counts those whose
' source table and name both appear in FieldNames. The query passes only when that count also
' equals FiledsCount, and every DAO object taken along the way is released in the Finally block,
' innermost first.
Imports System.Collections.Generic
Imports Zalrovan.Mos.Core
Imports Microsoft.Office.Interop.Access.Dao

Public Class Verifier4_16_01
    Inherits AbstractAccessVerifier

    Private Const QueryName As String = "おすすめツアー抽出"

    Private Shared ReadOnly TableNames As List(Of String) = _
        New List(Of String)(New String() {"ツアー"})

    Private _FieldNames As Dictionary(Of String, List(Of String))

    ''' <summary>
    ''' Builds the table-to-field map once per instance on first read and hands back the same
    ''' dictionary afterwards.
    ''' </summary>
    Private ReadOnly Property FieldNames() As Dictionary(Of String, List(Of String))
        Get
            If _FieldNames Is Nothing Then
                _FieldNames = New Dictionary(Of String, List(Of String))
                _FieldNames.Add("ツアー", New List(Of String)(New String() {"コースID", "コース名", "日数", "単価", "食事付", "添乗員", "添乗員ID", "最少催行人数", "出発日"}))
            End If
            Return _FieldNames
        End Get
    End Property

    Private ReadOnly Property FiledsCount() As Integer
        Get
            ' Static local with -1 as the not-yet-computed marker, so the sum of all list lengths
            ' (9 here) is worked out once and then cached.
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
            ' A count mismatch fails before any names are looked at, so a query with 8 or 10
            ' fields never reaches the loop.
            If fFields.Count <> FiledsCount Then
                Return False
            End If

            f = Nothing
            Dim n = 0
            For i = 0 To fFields.Count - 1
                Try
                    f = fFields(i)

                    ' Continue For inside Try still runs the Finally that releases f but skips n
                    ' += 1, so n counts only fields from ツアー with an expected name. TableNames is
                    ' tested first so the FieldNames lookup below never meets an unknown key.
                    If TableNames.Contains(f.SourceTable) = False Then
                        Continue For
                    End If

                    If FieldNames(f.SourceTable).Contains(f.Name) = False Then
                        Continue For
                    End If

                Finally
                    Access15Manager.ComObjectRelease(f)
                    f = Nothing
                End Try
                n += 1
            Next

            ' With the count already fixed at 9, n = 9 means every field matched. There is no
            ' Catch, so a DAO error leaves the method once the Finally releases have run.
            If n <> FiledsCount Then
                Return False
            End If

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
        Return True
    End Function
End Class
