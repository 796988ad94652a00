' Passes when the table named by TableNamePractice no longer exists and the table named by
' TableNameReal does, both checked through WorkOfficeManager.
Imports Zalrovan.Mos.Core

''' <summary>
''' 4-4-1 テーブルをコピーする
''' </summary>
Public Class Verifier4_04_01
    Inherits AbstractAccessVerifier

    Private Const TableNamePractice As String = "T_添乗員"
    Private Const TableNameReal As String = "添乗員"

    ''' <inheritdoc/>
    Protected Overrides Sub SaveInner()
        'do nothing
    End Sub

    ''' <inheritdoc/>
    Protected Overrides Function VerifyInner() As Boolean

        If WorkOfficeManager.IsExistsTable(TableNamePractice) Then
            Return False
        End If

        Return WorkOfficeManager.IsExistsTable(TableNameReal)

    End Function

End Class
