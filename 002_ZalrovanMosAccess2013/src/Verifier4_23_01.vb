' Checks the object counts in the database and that the query ツアー一覧_旧 has been removed. It expects
' four queries, four tables, and one form and one report in Basic mode or two of each otherwise.
Imports Zalrovan.Mos.Core

Public Class Verifier4_23_01
    Inherits AbstractAccessVerifier

    Private Const QueryName As String = "ツアー一覧_旧"

    Protected Overrides Sub SaveInner()
    End Sub

    Protected Overrides Function VerifyInner() As Boolean
        If WorkOfficeManager.GetQueryCount() <> 4 Then
            Return False
        End If

        If WorkOfficeManager.GetTableCount() <> 4 Then
            Return False
        End If

        If (Mode = Core.TestMode.Basic) Then
            If WorkOfficeManager.GetFormCount() <> 1 Then
                Return False
            End If

            If WorkOfficeManager.GetReportCount() <> 1 Then
                Return False
            End If
        Else
            If WorkOfficeManager.GetFormCount() <> 2 Then
                Return False
            End If

            If WorkOfficeManager.GetReportCount() <> 2 Then
                Return False
            End If
        End If

        ' The deletion test runs last, so any count mismatch above fails first.
        If WorkOfficeManager.IsExistsQuery(QueryName) Then
            Return False
        End If

        Return True
    End Function
End Class
