' Passes when the query ツアー別顧客抽出 is closed, exists, and its SQL holds the parameter filter
' comparing ツアー.コース名 with the prompt [コース名を入力してください]. VerifyInner reads the SQL property through
' DAO and searches it for the exact text of MeanFilter. There is no Catch, so a DAO error
' propagates once the Finally block has released the objects.
Imports Zalrovan.Mos.Core
Imports Microsoft.Office.Interop.Access.Dao

Public Class Verifier4_22_01
    Inherits AbstractAccessVerifier

    Private Const QueryName As String = "ツアー別顧客抽出"
    ''' <summary>
    ''' Exact, case-sensitive substring: brackets, parentheses and spacing must match what is
    ''' written here, but no trailing semicolon is required.
    ''' </summary>
    Private Const MeanFilter As String = "WHERE (((ツアー.コース名)=[コース名を入力してください]))"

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

            fProperty = fProperties("SQL")
            Dim strSQL As String = fProperty.Value

            If strSQL.Contains(MeanFilter) = False Then
                Return False
            End If

            Return True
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
