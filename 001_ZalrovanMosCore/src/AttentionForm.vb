''' <summary>
''' 利用上の注意点(テキストファイル)を表示するフォーム
''' </summary>
Public Class AttentionForm

    Private Sub AttentionForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' File.ReadAllText detects a byte order mark and otherwise reads the file as UTF-8.
        Me.AttentionTextBox.Text = IO.File.ReadAllText(FileUtility.GetAttensionFileInfo().FullName)
        ' Places the caret at the start with nothing selected, so the text opens at the top.
        Me.AttentionTextBox.Select(0, 0)
    End Sub

End Class
