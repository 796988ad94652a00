' Checks that the query "コンピュータ講座抽出" in the open Access database takes the expected fields from
' "講座", "会員名簿" and "申込", in the expected order. VerifyInner finds the query through DAO's
' CurrentDb.QueryDefs. If the query exposes fields, they are scored against FieldNames and
' FieldNamesOrder. If it exposes none, and only outside Test mode, the field list is parsed out of
' the SQL text and scored against FieldNamesCreateQuery and FieldNamesCreateQueryOrder. Every DAO
' object taken is passed to ComObjectRelease in a Finally block, with inner objects released
' before the collections that hold them.
Imports Zalrovan.Mos.Core
Imports Zalrovan.Mos.Core.Access15Manager

Imports Microsoft.Office.Interop

Imports Microsoft.Office.Interop.Access.Dao

Public Class Verifier2_22_01
    Inherits AbstractAccessVerifier

    ''' <summary>
    ''' Query that both VerifyInner and SaveInner work on; it is matched against QueryDef.Name with
    ''' case-sensitive String.Equals.
    ''' </summary>
    Private Const QueryName As String = "コンピュータ講座抽出"

    ''' <summary>
    ''' Source tables accepted for a field; a field from any other table is skipped and not counted.
    ''' </summary>
    Private Shared ReadOnly TableNames As List(Of String) = New List(Of String)({"講座", "会員名簿", "申込"})

    ''' <summary>
    ''' Expected field names per source table for a query that has fields. The dictionary is built
    ''' on the first read and kept in a Static local, so later reads return the same object. It
    ''' holds 5 names in all, which FiledsCount sums.
    ''' </summary>
    Private ReadOnly Property FieldNames As Dictionary(Of String, List(Of String))
        Get
            Static StaticMember As Dictionary(Of String, List(Of String))

            If StaticMember Is Nothing Then
                StaticMember = New Dictionary(Of String, List(Of String))
                StaticMember.Add("講座", New List(Of String)({"講座名", "区分コード"}))
                StaticMember.Add("会員名簿", New List(Of String)({"氏名"}))
                StaticMember.Add("申込", New List(Of String)({"講座コード", "申込日"}))
            End If

            Return StaticMember
        End Get
    End Property

    ''' <summary>
    ''' Same as FieldNames but without "区分コード" under "講座", giving 4 names; only the SQL-parsing path
    ''' uses it.
    ''' </summary>
    Private ReadOnly Property FieldNamesCreateQuery As Dictionary(Of String, List(Of String))
        Get
            Static StaticMember As Dictionary(Of String, List(Of String))

            If StaticMember Is Nothing Then
                StaticMember = New Dictionary(Of String, List(Of String))
                StaticMember.Add("講座", New List(Of String)({"講座名"}))
                StaticMember.Add("会員名簿", New List(Of String)({"氏名"}))
                StaticMember.Add("申込", New List(Of String)({"講座コード", "申込日"}))
            End If

            Return StaticMember
        End Get
    End Property

    ''' <summary>
    ''' Expected name at each field position: FieldNamesOrder(i) is the name the field at index i
    ''' must have, unless the non-Test shift in VerifyInner moves the comparison one place on.
    ''' </summary>
    Private ReadOnly Property FieldNamesOrder As List(Of String)
        Get
            Static StaticMember As List(Of String)

            If StaticMember Is Nothing Then
                StaticMember = New List(Of String)
                StaticMember.Add("講座コード")
                StaticMember.Add("講座名")
                StaticMember.Add("区分コード")
                StaticMember.Add("氏名")
                StaticMember.Add("申込日")
            End If

            Return StaticMember
        End Get
    End Property

    ''' <summary>
    ''' Order the parsed SQL items must follow. It is indexed by the running match count rather than
    ''' by item position, so unmatched items in between are passed over.
    ''' </summary>
    Private ReadOnly Property FieldNamesCreateQueryOrder As List(Of String)
        Get
            Static StaticMember As List(Of String)

            If StaticMember Is Nothing Then
                StaticMember = New List(Of String)
                StaticMember = New List(Of String)
                StaticMember.Add("講座コード")
                StaticMember.Add("講座名")
                StaticMember.Add("氏名")
                StaticMember.Add("申込日")
            End If

            Return StaticMember
        End Get
    End Property

    ''' <summary>
    ''' Total of expected names across FieldNames, computed once, with -1 marking "not yet
    ''' computed"; here 2 + 1 + 2 = 5.
    ''' </summary>
    Private ReadOnly Property FiledsCount As Integer
        Get
            Static StaticMember As Integer = -1

            If StaticMember = -1 Then
                StaticMember = 0
                For Each kv As KeyValuePair(Of String, List(Of String)) In FieldNames
                    StaticMember += kv.Value.Count
                Next
            End If

            Return StaticMember
        End Get
    End Property

    ''' <summary>
    ''' Same lazy sum over FieldNamesCreateQuery: 1 + 1 + 2 = 4.
    ''' </summary>
    Private ReadOnly Property FiledsCountCreateQuery As Integer
        Get
            Static StaticMember As Integer = -1

            If StaticMember = -1 Then
                StaticMember = 0
                For Each kv As KeyValuePair(Of String, List(Of String)) In FieldNamesCreateQuery
                    StaticMember += kv.Value.Count
                Next
            End If

            Return StaticMember
        End Get
    End Property


    ''' <summary>
    ''' Saves the query design through the manager's DoCmdSave for an acQuery object.
    ''' </summary>
    Protected Overrides Sub SaveInner()
        WorkOfficeManager.DoCmdSave(Access.AcObjectType.acQuery, QueryName)
    End Sub

    ''' <summary>
    ''' Returns False at once if the query does not exist. Otherwise result turns True only when a
    ''' QueryDef with the exact name passes one of the two scoring paths.
    ''' </summary>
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
            ' QueryDefs is walked by index and filtered by name; each QueryDef is released in the
            ' Finally below, which also runs on every Continue For.
            For index As Integer = 0 To qds.Count - 1
                Dim qd As QueryDef = Nothing
                Try
                    qd = qds(index)

                    If Not QueryName.Equals(qd.Name) Then
                        Continue For
                    End If

                    Dim flds As Fields = Nothing
                    Try
                        flds = qd.Fields
                        ' A query with fields is scored field by field; an empty Fields collection
                        ' sends control to the SQL-text path in the Else branch.
                        If Not flds.Count = 0 Then

                            Dim fld As Field = Nothing
                            Try

                                ' フィールド名と順番をチェック
                                Dim counter As Integer = 0
                                ' isAdvance only matters outside Test mode, where it starts False;
                                ' it records whether the one-place shift has been taken.
                                Dim isAdvance As Boolean = (Mode = TestMode.Test)
                                For i As Integer = 0 To flds.Count - 1
                                    ' The previous Field is released before the next is taken, so
                                    ' each Field from flds is released once; the last one is
                                    ' released in the Finally.
                                    If fld IsNot Nothing Then
                                        ComObjectRelease(fld)
                                        fld = Nothing
                                    End If
                                    fld = flds(i)

                                    ' A field counts only if its SourceTable is listed and its
                                    ' Name is expected for that table; in Test mode it must also
                                    ' sit exactly at its FieldNamesOrder position.
                                    If Not TableNames.Contains(fld.SourceTable) Then
                                        Continue For
                                    End If

                                    If Not FieldNames(fld.SourceTable).Contains(fld.Name) Then
                                        Continue For
                                    End If

                                    If Mode = TestMode.Test Then
                                        ' 本番のときは、順番違いを含めすべてOK
                                        If i >= FieldNamesOrder.Count OrElse Not FieldNamesOrder(i).Equals(fld.Name) Then
                                            Continue For
                                        End If
                                    Else
                                        ' Outside Test mode one gap is tolerated: the field is
                                        ' compared at i, and on the first mismatch the comparison
                                        ' shifts permanently to i + 1. Example with fields 講座コード,
                                        ' 講座名, 氏名, 申込日: indexes 0 and 1 match, and 氏名 fails
                                        ' against 区分コード at 2. The shift then compares 氏名 with
                                        ' index 3 and it matches, and 申込日 at i = 3 is compared
                                        ' with index 4 and matches, giving counter 4.
                                        Dim compareValue As Integer = IIf(isAdvance, i + 1, i)
                                        If compareValue >= FieldNamesOrder.Count OrElse Not FieldNamesOrder(compareValue).Equals(fld.Name) Then
                                            If isAdvance Then
                                                Continue For
                                            Else
                                                ' 基本フィールドが前にあった！認めよう
                                                compareValue += 1
                                                ' The shift stays on even if the retried comparison
                                                ' fails, so every later field is compared one place
                                                ' on.
                                                isAdvance = True
                                                If compareValue >= FieldNamesOrder.Count OrElse Not FieldNamesOrder(compareValue).Equals(fld.Name) Then
                                                    Continue For
                                                End If
                                            End If
                                        End If
                                    End If

                                    ' ここまで来たらOK
                                    counter += 1
                                Next

                                ' Test mode needs all FiledsCount (5) expected fields matched; a
                                ' pass stops the scan of QueryDefs.
                                If Mode = TestMode.Test Then
                                    ' 本番のときは必ず５フィールド
                                    If counter = FiledsCount Then
                                        result = True
                                        Exit For
                                    End If
                                Else
                                    ' 本番のときは
                                    Dim kouzaKubunCode As Boolean = True
                                    ' Second pass that looks for a field from "講座" named "区分コード";
                                    ' kouzaKubunCode stays True only if there is none.
                                    For jndex As Integer = 0 To flds.Count - 1
                                        If fld IsNot Nothing Then
                                            ComObjectRelease(fld)
                                            fld = Nothing
                                        End If
                                        fld = flds(jndex)
                                        If "講座".Equals(fld.SourceTable) AndAlso "区分コード".Equals(fld.Name) Then
                                            ' 講座から区分コードフィールドを加えた場合のみ
                                            kouzaKubunCode = False
                                            Exit For
                                        End If
                                    Next

                                    ' Accepts all 5 matches, or 4 when the query has no 講座 区分コード
                                    ' field, as in the shifted example above.
                                    If counter = FiledsCount OrElse (counter = FiledsCount - 1 AndAlso kouzaKubunCode) Then
                                        result = True
                                        Exit For
                                    End If
                                End If
                            Finally
                                ' Releases the last Field taken by either pass.
                                ComObjectRelease(fld)
                            End Try

                        Else

                            ' Test mode gives no credit to a query without fields and moves on to
                            ' the next QueryDef.
                            If Mode = TestMode.Test Then
                                Continue For
                            End If

                            ' The select list is the text between the end of the first "SELECT"
                            ' and the first "INTO", so only a SELECT ... INTO form can pass; both
                            ' searches are case-sensitive.
                            Dim sql As String = qd.SQL
                            Dim sl As Integer = sql.IndexOf("SELECT")
                            Dim il As Integer = sql.IndexOf("INTO")
                            Dim sel As Integer = sl + "SELECT".Length
                            ' Skips the query when "SELECT" is absent or "INTO" does not come
                            ' after it, which also keeps the Substring length from going negative.
                            If sl < 0 OrElse il < sel Then
                                Continue For
                            End If
                            Dim selectSection As String = sql.Substring(sel, il - sel)

                            Dim selectFields As New List(Of String)
                            ' Items are split on commas, trimmed and de-duplicated, keeping the
                            ' order in which they first appear.
                            For Each selectField As String In selectSection.Split(",")
                                If selectFields.Contains(selectField.Trim()) Then
                                Else
                                    selectFields.Add(selectField.Trim)
                                End If
                            Next

                            ' Allows 4 or 5 distinct items, that is FiledsCountCreateQuery plus at
                            ' most one extra; any other count skips the query.
                            Dim dif As Integer = selectFields.Count - FiledsCountCreateQuery
                            If 0 > dif OrElse dif > 1 Then
                                Continue For
                            End If

                            Dim counter As Integer = 0
                            ' Each item must be table.field; the first item with a different
                            ' number of dots ends the scan, keeping the count so far.
                            For Each fd As String In selectFields
                                Dim splitField As String() = fd.Split(".")

                                If Not splitField.Length = 2 Then
                                    Exit For
                                End If

                                Dim tblName As String = splitField(0)
                                Dim fldName As String = splitField(1)

                                If Not FieldNamesCreateQuery.ContainsKey(tblName) Then
                                    Continue For
                                End If
                                If Not FieldNamesCreateQuery(tblName).Contains(fldName) Then
                                    Continue For
                                End If

                                ' counter doubles as the index into the expected order, so items
                                ' must appear in sequence; an item that fits its table but not the
                                ' next expected name is passed over.
                                If Not FieldNamesCreateQueryOrder(counter).Equals(fldName) Then
                                    Continue For
                                End If

                                counter += 1
                            Next

                            ' Passes with all 4 names in order or with 3 of them.
                            If FiledsCountCreateQuery = counter OrElse FiledsCountCreateQuery = counter + 1 Then
                                ' 講座のフィールドは「*」で済ませようとします
                                result = True
                            End If

                        End If
                    Finally
                        ' Fields is released here and qd in the next Finally, even when Exit For
                        ' leaves the loop early.
                        ComObjectRelease(flds)
                    End Try

                Finally
                    ComObjectRelease(qd)
                End Try
            Next

            ' Stays False if no QueryDef with the name passed.
            Return result
        Finally
            ' Collections are released before the Database they came from.
            ComObjectRelease(qds)
            ComObjectRelease(db)
        End Try
    End Function

End Class
