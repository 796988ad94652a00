' Passes only when WorkOfficeManager reports no query named 受注リスト and does report one named 受注明細;
' SaveInner does nothing.
Imports Microsoft.Office.Interop
Imports Zalrovan.Mos.Core

Public Class Verifier3_21_01
    Inherits AbstractAccessVerifier

    Private Const MeanQueryName As String = "受注リスト"
    Private Const MeanQueryNameReal As String = "受注明細"

    Protected Overrides Sub SaveInner()

    End Sub

    Protected Overrides Function VerifyInner() As Boolean
        'クエリの存在チェック
        If WorkOfficeManager.IsExistsQuery(MeanQueryName) Then
            Return False
        End If
        If Not WorkOfficeManager.IsExistsQuery(MeanQueryNameReal) Then
            Return False
        End If
        Return True
    End Function

End Class
