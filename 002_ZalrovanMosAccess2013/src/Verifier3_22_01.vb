' Checks the crosstab query 売上リスト_クロス集計: it must exist and must not be open. Its SQL text, read
' from the current database's DAO QueryDefs, must equal one of two accepted strings. Every DAO
' object taken during the scan goes to Access15Manager.ComObjectRelease in Finally blocks, also
' when the loop continues or returns. SaveInner saves the query through
' WorkOfficeManager.DoCmdSave.
Imports Zalrovan.Mos.Core

Public Class Verifier3_22_01
    Inherits AbstractAccessVerifier

    Private Const QueryName As String = "売上リスト_クロス集計"

    Protected Overrides Sub SaveInner()
        WorkOfficeManager.DoCmdSave(Microsoft.Office.Interop.Access.AcObjectType.acQuery, QueryName)
    End Sub

    ''' <summary>
    ''' Two accepted forms of the same crosstab, with and without brackets around field names; each
    ''' ends with a semicolon and CRLF, so the stored SQL must match including that line break.
    ''' </summary>
    Private Shared ReadOnly MeanSQLs As List(Of String) = New List(Of String) _
       From {"TRANSFORM Sum(売上リスト.[数量]) AS 数量の合計" & vbCrLf &
"SELECT 売上リスト.[商品名], Sum(売上リスト.[数量]) AS [合計 数量]" & vbCrLf &
"FROM 売上リスト" & vbCrLf &
"GROUP BY 売上リスト.[商品名]" & vbCrLf &
"PIVOT 売上リスト.[区分];" & vbCrLf,
"TRANSFORM Sum(売上リスト.数量) AS 数量の合計" & vbCrLf &
"SELECT 売上リスト.商品名, Sum(売上リスト.数量) AS [合計 数量]" & vbCrLf &
"FROM 売上リスト" & vbCrLf &
"GROUP BY 売上リスト.商品名" & vbCrLf &
"PIVOT 売上リスト.区分;" & vbCrLf}

    '集計対象（テーブル）と列
    Private _FieldNames As Dictionary(Of String, List(Of String))
    Private ReadOnly Property FieldNames As Dictionary(Of String, List(Of String))
        Get
            ' Built lazily on first read: table 顧客 mapped to its columns 区分 and 顧客ID.
            If _FieldNames Is Nothing Then
                _FieldNames = New Dictionary(Of String, List(Of String))
                _FieldNames.Add("顧客", New List(Of String) From {"区分", "顧客ID"})
            End If
            Return _FieldNames
        End Get
    End Property

    '集計対象の列数
    Private ReadOnly Property FiledsCount As Integer
        Get
            ' Static local in an instance property: computed once per instance from FieldNames (2
            ' with the current entry), with -1 marking not yet counted.
            Static count As Integer = -1
            If count = -1 Then
                count = 0
                For Each item As KeyValuePair(Of String, List(Of String)) In FieldNames
                    count += item.Value.Count
                Next
            End If
            Return count
        End Get
    End Property

    Protected Overrides Function VerifyInner() As Boolean
        'クエリの存在チェック
        If Not WorkOfficeManager.IsExistsQuery(QueryName) Then
            Return False
        End If
        ' An open query fails even when its SQL is right.
        If WorkOfficeManager.IsLoadedQuery(QueryName) Then
            '閉じていないとダメ
            Return False
        End If

        'クエリのSQLチェック
        'クエリが読めないケース対策
        Dim ca As Microsoft.Office.Interop.Access.Application _
            = WorkOfficeManager.Application
        Dim acd As Microsoft.Office.Interop.Access.Dao.Database = Nothing
        Dim qdfs As Microsoft.Office.Interop.Access.Dao.QueryDefs = Nothing
        Try
            acd = ca.CurrentDb()
            qdfs = acd.QueryDefs
            Dim BooleanSelect As Boolean = False
            ' Scans the QueryDefs by index and checks only the one whose name matches;
            ' BooleanSelect stays False if none does.
            For i As Integer = 0 To qdfs.Count - 1
                Dim qdf As Microsoft.Office.Interop.Access.Dao.QueryDef = Nothing
                Try
                    qdf = qdfs(i)
                    If Not QueryName.Equals(qdf.Name) Then
                        Continue For
                    End If
                    'クエリのSQLの照合
                    For Each s As String In MeanSQLs
                        ' String.Compare is case-sensitive here, so only exactly matching text
                        ' counts.
                        If String.Compare(s, qdf.SQL) = 0 Then
                            BooleanSelect = True
                            Exit For
                        End If
                    Next
                Finally
                    ' Released on every iteration, including the Continue For path, before the
                    ' next QueryDef is fetched.
                    Access15Manager.ComObjectRelease(qdf)
                End Try
            Next
            Return BooleanSelect
        Finally
            Access15Manager.ComObjectRelease(qdfs)
            Access15Manager.ComObjectRelease(acd)
        End Try
    End Function

End Class
