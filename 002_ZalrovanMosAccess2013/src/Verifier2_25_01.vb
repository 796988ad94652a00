' Checks that the query "コンピュータ講座抽出" no longer includes the field "区分コード" and has exactly four
' fields. VerifyInner finds the QueryDef by name through DAO. A query with fields is judged by its
' field names. Outside Test mode, a query without fields is judged by the comma-separated text
' between "SELECT" and "INTO" in its SQL. Each DAO object is released after it has been read.
Imports Zalrovan.Mos.Core
Imports Zalrovan.Mos.Core.Access15Manager

Imports Microsoft.Office.Interop

Imports Microsoft.Office.Interop.Access.Dao

Public Class Verifier2_25_01
    Inherits AbstractAccessVerifier

    Private Const QueryName As String = "コンピュータ講座抽出"
    Private Const FieldName As String = "区分コード"

    ''' <summary>
    ''' Saves the query design through the manager's DoCmdSave.
    ''' </summary>
    Protected Overrides Sub SaveInner()
        WorkOfficeManager.DoCmdSave(Access.AcObjectType.acQuery, QueryName)
    End Sub

    Protected Overrides Function VerifyInner() As Boolean
        If Not WorkOfficeManager.IsExistsQuery(QueryName) Then
            Return False
        End If

        Dim app As Access.Application = WorkOfficeManager.Application

        Dim db As Database = Nothing
        Dim qds As QueryDefs = Nothing
        Try
            db = app.CurrentDb
            qds = db.QueryDefs

            Dim result As Boolean = False
            For index As Integer = 0 To qds.Count - 1
                Dim qd As QueryDef = Nothing
                Try
                    qd = qds(index)

                    If Not QueryName.Equals(qd.Name) Then
                        Continue For
                    End If

                    ' Parameter names are only written to debug output; each Parameter and the
                    ' collection are released and have no effect on the result.
                    Dim params As Parameters = qd.Parameters
                    Dim param As Parameter
                    For Each param In params
                        System.Diagnostics.Debug.WriteLine(param.Name)
                        ComObjectRelease(param)
                    Next
                    ComObjectRelease(params)

                    Dim flds As Fields = Nothing
                    Try
                        flds = qd.Fields
                        If Not flds.Count = 0 Then
                            Dim fld As Field = Nothing

                            Try
                                Dim fieldNames As New List(Of String)
                                ' fld is released before each reassignment and the last one in the
                                ' Finally, so each Field is released once.
                                For i As Integer = 0 To flds.Count - 1
                                    ComObjectRelease(fld)
                                    fld = flds(i)
                                    fieldNames.Add(fld.Name)
                                Next
                                ' Passes only when no field is named exactly "区分コード" and 4 names
                                ' were collected; the list is not de-duplicated, so duplicate
                                ' names would count twice.
                                If Not fieldNames.Contains(FieldName) Then
                                    If fieldNames.Count = 4 Then
                                        result = True
                                    End If
                                End If

                            Finally
                                ComObjectRelease(fld)
                            End Try

                        Else
                            ' In Test mode a query without fields fails this QueryDef.
                            If Mode = TestMode.Test Then
                                Continue For
                            End If

                            ' The select list is the text from the end of the first "SELECT" to
                            ' the first "INTO"; items are then trimmed and de-duplicated in
                            ' first-seen order.
                            Dim sql As String = qd.SQL
                            Dim sl As Integer = sql.IndexOf("SELECT")
                            Dim il As Integer = sql.IndexOf("INTO")
                            Dim sel As Integer = sl + "SELECT".Length
                            Dim selectSection As String = sql.Substring(sel, il - sel)

                            Dim selectFields As New List(Of String)
                            For Each selectField As String In selectSection.Split(",")
                                If selectFields.Contains(selectField.Trim()) Then
                                Else
                                    selectFields.Add(selectField.Trim)
                                End If
                            Next
                            ' Whole trimmed items are compared, so only an item written exactly as
                            ' "区分コード" counts as that field; 4 distinct items are required.
                            If Not selectFields.Contains(FieldName) Then
                                If selectFields.Count = 4 Then
                                    result = True
                                End If
                            End If

                        End If
                    Finally
                        ' Fields and QueryDef are released in their Finally blocks, which also run
                        ' on Continue For.
                        ComObjectRelease(flds)
                    End Try

                Finally
                    ComObjectRelease(qd)
                End Try
            Next

            ' False unless a QueryDef named QueryName passed.
            Return result
        Finally
            ComObjectRelease(qds)
            ComObjectRelease(db)
        End Try
    End Function

End Class
