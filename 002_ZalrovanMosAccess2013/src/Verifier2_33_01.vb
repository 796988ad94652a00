' Passes when the named report no longer exists in the database.
Imports Microsoft.Office.Interop.Access
Imports Zalrovan.Mos.Core

''' <summary>
''' 顧客レポート を削除せよ。
''' </summary>
Public Class Verifier2_33_01
    Inherits AbstractAccessVerifier

    Private Const ReportName As String = "旧会員一覧"

    Protected Overrides Sub SaveInner()
    End Sub

    Protected Overrides ReadOnly Property IsNeedMistakeCheckAtReal() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' In Mistake mode the database must hold exactly two forms and no reports. In every other mode
    ''' this check always passes.
    ''' </summary>
    Protected Overrides Function VerifyInnerMistake() As Boolean
        If (Me.Mode = TestMode.Mistake) Then
            If (WorkOfficeManager.GetFormCount() <> 2) Then
                Return False
            End If

            If (WorkOfficeManager.GetReportCount() <> 0) Then
                Return False
            End If
        Else
        End If
        Return True
    End Function

    Protected Overrides Function VerifyInner() As Boolean
        ' The result is true exactly when the report cannot be found.
        Return (WorkOfficeManager.IsExistsReport(ReportName) = False)
    End Function

End Class
