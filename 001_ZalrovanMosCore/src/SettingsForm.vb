''' <summary>
''' ユーザー名と成績データの保存先を設定するフォーム
''' </summary>
''' <remarks>値は SettingUtility.Instance に書き込み、保存はその ValueChanged を受ける側が行います。</remarks>
Public Class SettingsForm

    ''' <summary>表示を始めた時の保存先フォルダ</summary>
    Private _firstFolder As String

    ''' <summary>
    ''' Fills the fields from the shared settings; _firstFolder keeps the folder shown at load so OK
    ''' can tell whether the folder was changed.
    ''' </summary>
    Private Sub SettingsForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.UserNameTextBox.Text = SettingUtility.Instance.UserName
        ' 保存先が未設定の場合は、現在使われているフォルダを表示します。
        _firstFolder = IO.Path.GetDirectoryName(FileUtility.ResultDataPath)
        Me.ResultDataFolderTextBox.Text = _firstFolder
    End Sub

    Private Sub BrowseButton_Click(sender As Object, e As EventArgs) Handles BrowseButton.Click
        ' Opens the dialog at the folder typed in the box, so browsing continues from what is
        ' shown.
        Me.ResultDataFolderBrowserDialog.SelectedPath = Me.ResultDataFolderTextBox.Text
        If Me.ResultDataFolderBrowserDialog.ShowDialog(Me) = DialogResult.OK Then
            Me.ResultDataFolderTextBox.Text = Me.ResultDataFolderBrowserDialog.SelectedPath
        End If
    End Sub

    Private Sub OKButton_Click(sender As Object, e As EventArgs) Handles OKButton.Click
        ' This raises ValueChanged only when the name differs from the stored one, so pressing OK
        ' without edits saves no name.
        SettingUtility.Instance.UserName = Me.UserNameTextBox.Text
        ' 保存先は変えた時だけ設定します(設定すると成績データが移動されるため)。
        If Not String.Equals(_firstFolder, Me.ResultDataFolderTextBox.Text) Then
            ' 未設定なら先に今のフォルダを設定します(移動は設定済みの保存先からだけ行われるため)。
            If String.IsNullOrWhiteSpace(SettingUtility.Instance.ResultDatSavePath) Then SettingUtility.Instance.ResultDatSavePath = _firstFolder
            ' For example, with no saved folder and a shown folder D changed to E, D is set first
            ' and raises one ValueChanged, then E raises a second, so the receiver sees a change
            ' from D to E.
            SettingUtility.Instance.ResultDatSavePath = Me.ResultDataFolderTextBox.Text
        End If
    End Sub

End Class
