' Passes when the query ツアー予約リスト exists, its SQL sorts by 顧客情報.顧客ID and it holds no WHERE clause.
' VerifyInner reads the SQL property through DAO and tests it by plain substring search. Any
' exception becomes False, and the Finally block releases the DAO objects in reverse order of
' acquisition.
Imports Zalrovan.Mos.Core
Imports Microsoft.Office.Interop.Access.Dao

Public Class Verifier4_19_01
    Inherits AbstractAccessVerifier

    Private Const MeanQueryName As String = "ツアー予約リスト"
    ''' <summary>
    ''' Matched exactly, so the table and field must appear unbracketed, joined by a dot, with
    ''' single spaces as written here.
    ''' </summary>
    Private Const ExpectedValue As String = "ORDER BY 顧客情報.顧客ID"

    ''' <summary>
    ''' Saves the query as a query object through WorkOfficeManager.DoCmdSave.
    ''' </summary>
    Protected Overrides Sub SaveInner()
        WorkOfficeManager.DoCmdSave(Microsoft.Office.Interop.Access.AcObjectType.acQuery, MeanQueryName)
    End Sub
    Protected Overrides Function VerifyInner() As Boolean
        Dim fApp = WorkOfficeManager.Application

        Dim fDbase As Microsoft.Office.Interop.Access.Dao.Database = Nothing
        Dim fQueryDefs As Microsoft.Office.Interop.Access.Dao.QueryDefs = Nothing
        Dim fQueryDef As Microsoft.Office.Interop.Access.Dao.QueryDef = Nothing

        Dim fProperties As Microsoft.Office.Interop.Access.Dao.Properties = Nothing
        Dim fProperty As Microsoft.Office.Interop.Access.Dao.Property = Nothing

        Try
            fDbase = fApp.CurrentDb()
            fQueryDefs = fDbase.QueryDefs

            If WorkOfficeManager.IsExistsQuery(MeanQueryName) = False Then
                Return False
            End If

            fQueryDef = fQueryDefs(MeanQueryName)
            fProperties = fQueryDef.Properties

            fProperty = fProperties("SQL")

            Dim strSQL As String = fProperty.Value

            If strSQL.Contains(ExpectedValue) = False Then
                Return False
            End If

            ' Any occurrence of the uppercase text WHERE anywhere in the SQL fails the check, so
            ' the query must carry no filter at all.
            If strSQL.Contains("WHERE") Then
                Return False
            End If

            Return True
        Catch ex As Exception
            Return False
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
