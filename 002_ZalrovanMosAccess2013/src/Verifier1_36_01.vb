' Returns the Auto Compact option of the running Access application, but returns False whenever
' the Remove Personal Information option is on; both options are read through GetOption and
' converted with CBool.
Imports System.Runtime.InteropServices.Marshal
Imports Access = Microsoft.Office.Interop.Access
Imports Microsoft.Office.Interop.Access.Dao
Imports Zalrovan.Mos.Core
Imports Zalrovan.Mos.Core.Access15Manager

Public Class Verifier1_36_01
    Inherits AbstractAccessVerifier

    Private Const OptionName As String = "Auto Compact"

    Protected Overrides Sub SaveInner()
        ' 保存するものはない
    End Sub

    Protected Overrides Function VerifyInner() As Boolean
        Dim app As Access.Application = WorkOfficeManager.Application
        Dim enabled As Boolean = CBool(app.GetOption(OptionName))
        Dim removed As Boolean = CBool(app.GetOption("Remove Personal Information"))

        If removed Then
            Return False
        Else
            app = Nothing
            Return enabled
        End If
    End Function

End Class
