' Passes when the query ツアー予約リスト is closed, exists, no longer outputs the field フリガナ and has
' exactly seven fields. VerifyInner copies the name of each DAO field into a list, releasing each
' Field as soon as its name is read, and then tests that list. Exceptions become False, and the
' Finally block releases the remaining DAO objects.
Imports System.Collections.Generic
Imports Zalrovan.Mos.Core
Imports Microsoft.Office.Interop.Access.Dao

Public Class Verifier4_20_01
    Inherits AbstractAccessVerifier

    Private Const QueryName As String = "ツアー予約リスト"
    Private Const FieldName As String = "フリガナ"

    Protected Overrides Sub SaveInner()
    End Sub

    Protected Overrides Function VerifyInner() As Boolean
        'ロードされていたら失敗
        If WorkOfficeManager.IsLoadedQuery(QueryName) Then
            Return False
        End If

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

            f = Nothing
            ' Names are copied out so that each COM Field object can be released inside the loop
            ' rather than held until the end.
            Dim FieldsList As List(Of String) = New List(Of String)
            For i = 0 To fFields.Count - 1
                Try
                    f = fFields(i)
                    FieldsList.Add(f.Name)
                Finally
                    Access15Manager.ComObjectRelease(f)
                    f = Nothing
                End Try
            Next

            If FieldsList.Contains(FieldName) = True Then
                Return False
            End If

            ' Seven is the eight-field list checked by Verifier4_18_01 less フリガナ. A query that
            ' dropped フリガナ but added some other field still fails here.
            If FieldsList.Count <> 7 Then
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
