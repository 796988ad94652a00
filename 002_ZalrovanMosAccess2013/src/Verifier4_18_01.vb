' Checks the field list of the query ツアー予約リスト: eight fields from 顧客情報, ツアー and 予約, named as in
' FieldNames and placed in the order given by FieldNamesOrder. In Basic mode all eight must be
' present in that order. In any other mode the query may instead drop exactly one of them, as long
' as the rest keep their order. VerifyInner opens the query through DAO, checks the field count,
' and counts the fields that pass the table, name and position tests. It then compares that count
' with the mode's target and releases every DAO object in the Finally block.
Imports System.Collections.Generic
Imports System.Linq
Imports Zalrovan.Mos.Core
Imports Microsoft.Office.Interop.Access.Dao

Public Class Verifier4_18_01
    Inherits AbstractAccessVerifier

    Private Const QueryName As String = "ツアー予約リスト"

    Private Shared ReadOnly TableNames As List(Of String) = _
        New List(Of String)(New String() {"顧客情報", "ツアー", "予約"})

    Private _FieldNames As Dictionary(Of String, List(Of String))
    Private _FieldNamesOrder As List(Of String)

    Private ReadOnly Property FieldNames() As Dictionary(Of String, List(Of String))
        Get
            If _FieldNames Is Nothing Then
                _FieldNames = New Dictionary(Of String, List(Of String))
                _FieldNames.Add("顧客情報", New List(Of String)(New String() {"顧客ID", "氏名", "フリガナ", "都道府県", "住所"}))
                _FieldNames.Add("ツアー", New List(Of String)(New String() {"コース名", "食事付"}))
                _FieldNames.Add("予約", New List(Of String)(New String() {"人数"}))
            End If
            Return _FieldNames
        End Get
    End Property

    ''' <summary>
    ''' Concatenates the per-table lists in the dictionary's enumeration order. With entries
    ''' returned as added, this gives 顧客ID, 氏名, フリガナ, 都道府県, 住所, コース名, 食事付, 人数, so index i is the
    ''' expected position of field i.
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
            ' Cached sum of the list lengths, 5 + 2 + 1 = 8, with -1 marking it as not yet
            ' computed.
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

            If (Mode = Core.TestMode.Basic) Then
                If fFields.Count <> FiledsCount Then
                    Return False
                End If
            Else
                ' Outside Basic mode a 7-field query is also let through, which is the form with
                ' one expected field removed.
                If fFields.Count <> FiledsCount AndAlso _
                    fFields.Count <> FiledsCount - 1 Then
                    Return False
                End If
            End If

            f = Nothing
            Dim n = 0
            ' b records whether the one allowed gap has been used; it starts False outside Basic
            ' mode.
            Dim b As Boolean = (Mode = Core.TestMode.Basic)
            For i = 0 To fFields.Count - 1
                Try
                    f = fFields(i)

                    If TableNames.Contains(f.SourceTable) = False Then
                        Continue For
                    End If

                    If FieldNames(f.SourceTable).Contains(f.Name) = False Then
                        Continue For
                    End If

                    If (Mode = Core.TestMode.Basic) Then
                        If FieldNamesOrder.Item(i).Equals(f.Name) = False Then
                            Continue For
                        End If
                    Else
                        ' X is the expected position of field i, shifted by one once a gap has
                        ' been taken. Example with フリガナ removed: fields 0 and 1 match at X = 0 and
                        ' 1. 都道府県 at i = 2 misses フリガナ at X = 2, so X becomes 3, it matches and b
                        ' turns True. 住所 through 人数 then match at X = 4 to 7, giving n = 7.
                        Dim X As Integer = IIf(b, i + 1, i)
                        If X >= FieldNamesOrder.Count OrElse Not FieldNamesOrder.Item(X).Equals(f.Name) Then
                            ' Only one shift is ever tried, because b is set even when the shifted
                            ' match also fails; later mismatches simply go uncounted. The X >=
                            ' Count tests keep Item from reading past the last expected name.
                            If Not b Then
                                X = X + 1
                                b = True
                                If X >= FieldNamesOrder.Count OrElse Not FieldNamesOrder.Item(X).Equals(f.Name) Then
                                    Continue For
                                End If
                            Else
                                Continue For
                            End If
                        End If
                    End If
                Finally
                    Access15Manager.ComObjectRelease(f)
                    f = Nothing
                End Try
                n += 1
            Next

            If (Mode = Core.TestMode.Basic) Then
                If n <> FiledsCount Then
                    Return False
                End If
            Else
                ' Outside Basic mode every field actually present must have matched, whether the
                ' query has 7 or 8 fields.
                If n <> fFields.Count Then
                    Return False
                End If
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
