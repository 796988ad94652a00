' Stand-in for the separate updater program Zalrovan.Mos.UpdateManager.exe (not in this repo). UpdateManager.Update
' starts it with the update list's URL followed by the file names of the pending updates; it downloads each file from
' the list's site into its own folder and says which files it fetched.
Imports System.IO
Imports System.Net

Public Module Program
    Public Sub Main(args As String())
        Dim folder = Path.GetDirectoryName(GetType(Program).Assembly.Location)
        Dim site As New Uri(args(0))
        Dim fetched As New List(Of String)
        Using client As New WebClient
            For Each fileName In args.Skip(1)
                Dim target = Path.Combine(folder, Path.GetFileName(fileName))
                client.DownloadFile(New Uri(site, fileName), target)
                fetched.Add(target)
            Next
        End Using
        MessageBox.Show("更新プログラムをダウンロードしました。" & vbCrLf & String.Join(vbCrLf, fetched), "更新プログラム")
    End Sub
End Module
