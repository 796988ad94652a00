' Passes when the query おすすめツアー抽出 is closed and its SQL text holds one of four accepted WHERE
' clauses that keep ツアー.単価 between 50000 and 100000. VerifyInner reads the query's SQL property
' through DAO and tests it by plain substring search against MeanFilters. Each DAO object is
' released in the Finally block, whichever way the method returns.
Imports System.Collections.Generic
Imports Zalrovan.Mos.Core

Public Class Verifier4_17_01
    Inherits AbstractAccessVerifier

    Private Const QueryName As String = "おすすめツアー抽出"

    ''' <summary>
    ''' The variants cover the field written with or without brackets and the range written either
    ''' as &gt;= And &lt;= or as Between. Matching is exact and case-sensitive, so any other spacing
    ''' or form fails.
    ''' </summary>
    Private MeanFilters As List(Of String) = _
        New List(Of String)(New String() {"WHERE ((([ツアー].単価)>=50000 And ([ツアー].単価)<=100000));", _
                                           "WHERE ((([ツアー].[単価])>=50000 And ([ツアー].[単価])<=100000));", _
                                           "WHERE ((([ツアー].単価) Between 50000 And 100000));", _
                                           "WHERE ((([ツアー].[単価]) Between 50000 And 100000));"})

    ''' <summary>
    ''' Writes nothing; the check reads only what is already stored in the database.
    ''' </summary>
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

        Dim fProperties As Microsoft.Office.Interop.Access.Dao.Properties = Nothing
        Dim fProperty As Microsoft.Office.Interop.Access.Dao.Property = Nothing

        Try
            fDbase = fApp.CurrentDb()
            fQueryDefs = fDbase.QueryDefs

            If WorkOfficeManager.IsExistsQuery(QueryName) = False Then
                Return False
            End If

            fQueryDef = fQueryDefs(QueryName)
            fProperties = fQueryDef.Properties

            Try
                ' Any failure reading the SQL property or its value becomes False through the
                ' Catch below, while the outer Finally still releases every object.
                fProperty = fProperties("SQL")

                Dim strSQL As String = fProperty.Value

                Dim result As Boolean = False
                ' Stops at the first variant found; if none matches, result stays False.
                For Each x In MeanFilters
                    If strSQL.Contains(x) Then
                        result = True
                        Exit For
                    End If
                Next

                Return result
            Catch ex As Exception
                Return False
            End Try

        Finally
            Access15Manager.ComObjectRelease(fProperty)
            fProperty = Nothing

            Access15Manager.ComObjectRelease(fProperties)
            fProperties = Nothing

            Access15Manager.ComObjectRelease(fQueryDef)
            fQueryDef = Nothing

            Access15Manager.ComObjectRelease(fQueryDefs)
            fQueryDefs = Nothing

            Access15Manager.ComObjectRelease(fDbase)
            fDbase = Nothing
        End Try
    End Function
End Class
