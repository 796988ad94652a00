' Checks that the make-table step has been run. The table "コンピュータ講座受講名簿" must exist and hold
' records, and the query "コンピュータ講座抽出" must exist, be closed and no longer write into that table.
' The existence checks go through the manager, while the record count and SQL are read from DAO
' TableDefs and QueryDefs and released in Finally blocks.
Imports Zalrovan.Mos.Core
Imports Zalrovan.Mos.Core.Access15Manager

Imports Microsoft.Office.Interop

Imports Microsoft.Office.Interop.Access.Dao

Public Class Verifier2_26_01
    Inherits AbstractAccessVerifier

    Private Const QueryName As String = "コンピュータ講座抽出"
    Private Const TableName As String = "コンピュータ講座受講名簿"

    ''' <summary>
    ''' Nothing is saved; this verifier only reads.
    ''' </summary>
    Protected Overrides Sub SaveInner()
    End Sub

    Protected Overrides Function VerifyInner() As Boolean
        ' Checked in order: a missing table, a missing query or a query open in the application
        ' fails before DAO is touched.
        If Not WorkOfficeManager.IsExistsTable(TableName) Then
            Return False
        ElseIf Not WorkOfficeManager.IsExistsQuery(QueryName) Then
            Return False
        ElseIf WorkOfficeManager.IsLoadedQuery(QueryName) Then
            Return False
        End If

        Dim app As Access.Application = WorkOfficeManager.Application

        Dim db As Database = Nothing
        Dim tds As TableDefs = Nothing
        Dim qds As QueryDefs = Nothing
        Try
            db = app.CurrentDb
            tds = db.TableDefs
            qds = db.QueryDefs

            Dim td As TableDef = Nothing
            Dim qd As QueryDef = Nothing
            Try
                td = tds(TableName)

                ' Test mode needs a positive RecordCount.
                If Mode = TestMode.Test Then
                    If Not 0 < td.RecordCount Then
                        Return False
                    End If
                Else
                    ' Outside Test mode a RecordCount of -1 is also accepted; zero and other
                    ' negative values fail.
                    If 0 >= td.RecordCount Then
                        If Not td.RecordCount = -1 Then
                            Return False
                        End If
                    End If
                End If

                Try
                    qd = qds(QueryName)
                    ' Fails while the SQL still contains the exact text "INTO コンピュータ講座受講名簿"; qd is
                    ' released in the Finally either way.
                    If qd.SQL.Contains("INTO コンピュータ講座受講名簿") Then
                        Return False
                    End If
                Finally
                    ComObjectRelease(qd)
                End Try

                ' Returning from inside the Try still runs both Finally blocks, which release td,
                ' then qds, tds and db.
                Return True
            Finally
                ComObjectRelease(td)
            End Try
        Finally
            ComObjectRelease(qds)
            ComObjectRelease(tds)
            ComObjectRelease(db)
        End Try
    End Function

End Class
