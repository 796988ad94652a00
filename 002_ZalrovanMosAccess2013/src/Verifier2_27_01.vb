' Checks that the form "旧講座一覧" has been deleted, and in Test mode also that no form and exactly
' one report remain.
Imports Zalrovan.Mos.Core
Imports Zalrovan.Mos.Core.Access15Manager

Imports Microsoft.Office.Interop

Imports Microsoft.Office.Interop.Access.Dao

Public Class Verifier2_27_01
    Inherits AbstractAccessVerifier

    Private Const FormName As String = "旧講座一覧"

    Protected Overrides Sub SaveInner()
    End Sub

    ''' <summary>
    ''' Always True; outside Test mode VerifyInnerMistake returns True without checking anything.
    ''' </summary>
    Protected Overrides ReadOnly Property IsNeedMistakeCheckAtReal As Boolean
        Get
            Return True
        End Get
    End Property

    Protected Overrides Function VerifyInnerMistake() As Boolean

        If Mode = TestMode.Test Then
            If Not WorkOfficeManager.GetFormCount = 0 Then
                Return False
            End If
            If Not WorkOfficeManager.GetReportCount = 1 Then
                Return False
            End If
        Else
        End If

        Return True
    End Function

    ''' <summary>
    ''' Passes when the form no longer exists.
    ''' </summary>
    Protected Overrides Function VerifyInner() As Boolean
        Return Not WorkOfficeManager.IsExistsForm(FormName)
    End Function

End Class
