Imports System.Net
Imports Zalrovan.Mos.Core

''' <summary>
''' The update check as the menu runs it, against an update list served on this machine at the UpdateInfoFileUrls
''' address.
''' </summary>
Public Class UpdateCheckTests

    <Fact>
    Public Sub KeepsOnlyVersionsNewerThanTheProgram()
        Using listener As New HttpListener()
            listener.Prefixes.Add("http://localhost:8631/update/")
            listener.Start()
            Dim serving = Task.Run(Sub()
                                       Dim context = listener.GetContext()
                                       Dim body = Text.Encoding.UTF8.GetBytes(
                                           "<MosDataSet><UpdateInfo><Version>0.9.0</Version><FileName>Old.txt</FileName></UpdateInfo>" &
                                           "<UpdateInfo><Version>1.10.0</Version><FileName>New.txt</FileName></UpdateInfo>" &
                                           "<UpdateInfo><Version>1.9.0</Version><FileName>Mid.txt</FileName></UpdateInfo></MosDataSet>")
                                       context.Response.OutputStream.Write(body, 0, body.Length)
                                       context.Response.Close()
                                   End Sub)
            UpdateManager.Instance.ReloadUpdateInfoBySupportSite()
            serving.Wait(5000)
        End Using
        Assert.Equal({"New.txt", "Mid.txt"}, UpdateManager.Instance.UpdateInfo.UpdateInfo.Select(Function(r) r.FileName))
        ' Versions compare part by part, so 1.10.0 is newer than 1.9.0.
        Assert.Equal("1.10.0", UpdateManager.Instance.LastUpdateVersion)
    End Sub
End Class
