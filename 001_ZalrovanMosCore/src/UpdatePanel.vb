''' <summary>
''' 更新プログラムの確認。UpdateManager が見つけた更新を一覧にし、適用します。
''' </summary>
Public Class UpdatePanel

    ''' <summary>
    ''' 現在のバージョンと、適用できる更新プログラムの一覧を表示します。
    ''' </summary>
    Public Sub ApplyUpdates()
        ' Rebuilds the list from UpdateManager.Instance.UpdateInfo on every call; with no update
        ' info the list stays empty and the button is disabled.
        Me.CurrentVersionLabel.Text = String.Format("現在のバージョン: {0}", FileUtility.GetCurrentVersion())
        Me.UpdateListView.Items.Clear()
        Dim info As MosDataSet = UpdateManager.Instance.UpdateInfo
        If info IsNot Nothing Then
            For Each row As MosDataSet.UpdateInfoRow In info.UpdateInfo
                Me.UpdateListView.Items.Add(New ListViewItem(New String() {row.Version, row.FileName}))
            Next
        End If
        Dim hasUpdate As Boolean = 0 < Me.UpdateListView.Items.Count
        Me.MessageLabel.Text = If(hasUpdate, "新しい更新プログラムがあります。適用するとプログラムが更新されます。", "新しい更新プログラムはありません。")
        Me.UpdateButton.Enabled = hasUpdate
    End Sub

    Private Sub UpdateButton_Click(sender As Object, e As EventArgs) Handles UpdateButton.Click
        ' ApplyUpdates enables this button only when it listed at least one update.
        UpdateManager.Instance.Update()
    End Sub

End Class
