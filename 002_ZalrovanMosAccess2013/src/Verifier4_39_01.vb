Imports Zalrovan.Mos.Core
Imports System.IO

Public Class Verifier4_39_01
    Inherits AbstractAccessVerifier

    Private Const FileName As String = "予約一覧.pdf"

    Protected Overrides Sub SaveInner()
    End Sub

    Protected Overrides Function VerifyInner() As Boolean
        Dim docDir As DirectoryInfo = Nothing

        Dim targetFileInfo As FileInfo = Nothing

        Try
            docDir = FileUtility.GetDocumentDirectory(IO.Path.GetExtension(FileName))
            targetFileInfo = New FileInfo(Path.Combine(docDir.FullName, FileName))

            ' Exists is evaluated before the Finally deletes the file, so a file that was found
            ' still returns True.
            Return targetFileInfo.Exists

        Finally
            If Not targetFileInfo Is Nothing AndAlso targetFileInfo.Exists Then
                targetFileInfo.Delete()
            End If
        End Try
    End Function

End Class
