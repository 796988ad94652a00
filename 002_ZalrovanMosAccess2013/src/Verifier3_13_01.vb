' Checks that the 顧客区分一覧 query exists and that its output columns match an expected list of 顧客
' fields in a fixed order; SaveInner saves that query. FieldNames lazily builds a map from source
' table to expected field names, FiledsCount totals those names once, and FieldNamesOrder flattens
' the map into the position-by-position order. VerifyInner finds the query by name among the
' QueryDefs and requires its field count to equal FiledsCount. It then counts the columns that
' come from 顧客, carry an expected name and sit at the expected position, and compares that tally
' with a target that depends on Mode.
Imports Microsoft.Office.Interop
Imports Zalrovan.Mos.Core

''' <summary>
''' クエリ（集計）検証クラス（3_13_01）
''' </summary>
Public Class Verifier3_13_01
    Inherits AbstractAccessVerifier

    Private Const QueryName As String = "顧客区分一覧"

    ''' <summary>
    ''' Only columns whose SourceTable is in this list are considered; every entry here is also a
    ''' key of FieldNames, so the dictionary lookup in VerifyInner cannot miss.
    ''' </summary>
    Private Shared TableNames As New List(Of String)(New String() {"顧客"})

    Private _fieldNames As Dictionary(Of String, List(Of String))
    Private _fieldNamesOrder As List(Of String)

    ''' <summary>
    ''' フィールド名を取得します。
    ''' </summary>
    Private ReadOnly Property FieldNames As Dictionary(Of String, List(Of String))
        Get
            ' Built on first access and kept for the instance, so entries added later go into this
            ' same list.
            If _fieldNames Is Nothing Then
                _fieldNames = New Dictionary(Of String, List(Of String))
                _fieldNames.Add("顧客", New List(Of String)(New String() {"区分", "顧客ID"}))
            End If

            Return _fieldNames
        End Get
    End Property

    ''' <summary>
    ''' フィールドの数を取得します。
    ''' </summary>
    Private ReadOnly Property FiledsCount As Integer
        Get
            ' A Static local in an instance property keeps its value per instance between calls,
            ' and -1 marks "not computed yet". The sum is therefore taken once, for example 2 for
            ' 区分 and 顧客ID, and later changes to FieldNames do not change it.
            Static fieldsCount As Integer = -1
            If fieldsCount = -1 Then
                fieldsCount = 0
                For Each pair In Me.FieldNames
                    fieldsCount += pair.Value.Count
                Next
            End If

            Return fieldsCount
        End Get
    End Property

    ''' <summary>
    ''' フィールドの順番を取得します。
    ''' </summary>
    Private ReadOnly Property FieldNamesOrder As List(Of String)
        Get
            If _fieldNamesOrder Is Nothing Then
                _fieldNamesOrder = New List(Of String)
                ' The order follows the dictionary's enumeration order and each list's order; with
                ' one key this gives 区分 then 顧客ID, plus any names added to that list before the
                ' first access.
                For Each pair In Me.FieldNames
                    _fieldNamesOrder.AddRange(pair.Value)
                Next
            End If

            Return _fieldNamesOrder
        End Get
    End Property

    ''' <summary>
    ''' データを保存します。
    ''' </summary>
    Protected Overrides Sub SaveInner()
        Me.WorkOfficeManager.DoCmdSave(Access.AcObjectType.acQuery, Me.QueryName)
    End Sub

    ''' <summary>
    ''' 内部検証ロジックを実装します。
    ''' </summary>
    ''' <returns>検証結果に成功した場合、true。それ以外の場合、false。</returns>
    Protected Overrides Function VerifyInner() As Boolean
        Dim count2 As Integer

        ' クエリの存在チェック
        If Not Me.WorkOfficeManager.IsExistsQuery(Me.QueryName) Then
            Return False
        End If

        ' クエリの設定値をチェック
        Dim app = Me.WorkOfficeManager.Application
        Dim database As Access.Dao.Database = Nothing
        Dim queryDefs As Access.Dao.QueryDefs = Nothing
        Dim queryDef As Access.Dao.QueryDef = Nothing
        Dim fields As Access.Dao.Fields = Nothing
        Dim field As Access.Dao.Field = Nothing

        Try
            database = app.CurrentDb
            queryDefs = database.QueryDefs

            Dim result = False
            Dim count = queryDefs.Count - 1
            For i As Integer = 0 To count
                queryDef = Nothing
                Try
                    queryDef = queryDefs(i)
                    If Not Me.QueryName.Equals(queryDef.Name) Then
                        Continue For
                    End If

                    fields = Nothing
                    Try
                        fields = queryDef.Fields
                        ' This is the first use of FiledsCount in VerifyInner, so the cached value
                        ' is 2, and a query with any other number of output columns is skipped.
                        If Not fields.Count = Me.FiledsCount Then
                            Continue For
                        End If

                        field = Nothing
                        ' In Standard mode, 顧客数 is appended to the 顧客 list, and because
                        ' FiledsCount is already cached as 2, count2 becomes 2 - 1 = 1; in any
                        ' other mode, count2 is 2.
                        If (Mode <> TestMode.Standard) Then
                            count2 = Me.FiledsCount
                        ElseIf (Mode = TestMode.Standard) Then
                            FieldNames("顧客").Add("顧客数")
                            count2 = Me.FiledsCount - 1
                        End If
                        Try
                            Dim passCount As Integer = 0
                            Dim fieldCount = fields.Count - 1
                            For j As Integer = 0 To fieldCount
                                ' The previous column's object is released before the next one is
                                ' fetched; the Finally below releases the last one.
                                If field IsNot Nothing Then
                                    Access15Manager.ComObjectRelease(field)
                                End If
                                field = fields(j)

                                If Not TableNames.Contains(field.SourceTable) Then
                                    Continue For
                                End If

                                If Not Me.FieldNames(field.SourceTable).Contains(field.Name) Then
                                    Continue For
                                End If

                                ' Position matters: a column passes only if the name at the same
                                ' index in FieldNamesOrder equals its own. For example, 顧客ID at
                                ' index 0 fails because index 0 expects 区分.
                                If Not Me.FieldNamesOrder(j).Equals(field.Name) Then
                                    Continue For
                                End If

                                passCount += 1
                            Next

                            ' passCount must equal count2 exactly: both columns outside Standard,
                            ' exactly one in Standard. Exit For then leaves the query loop.
                            If passCount = count2 Then
                                result = True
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

            ' False when no query with this name passes; a query whose tally differs just falls
            ' through to the next QueryDef.
            Return result
        Finally
            Access15Manager.ComObjectRelease(queryDefs)
            queryDefs = Nothing
            Access15Manager.ComObjectRelease(database)
            database = Nothing
        End Try
    End Function
End Class
