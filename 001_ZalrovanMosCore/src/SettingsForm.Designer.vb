<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class SettingsForm
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.UserNameLabel = New System.Windows.Forms.Label()
        Me.UserNameTextBox = New System.Windows.Forms.TextBox()
        Me.ResultDataFolderLabel = New System.Windows.Forms.Label()
        Me.ResultDataFolderTextBox = New System.Windows.Forms.TextBox()
        Me.BrowseButton = New System.Windows.Forms.Button()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.CancelSettingsButton = New System.Windows.Forms.Button()
        Me.ResultDataFolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.SuspendLayout()
        '
        'UserNameLabel
        '
        Me.UserNameLabel.AutoSize = True
        Me.UserNameLabel.Location = New System.Drawing.Point(16, 16)
        Me.UserNameLabel.Name = "UserNameLabel"
        Me.UserNameLabel.Size = New System.Drawing.Size(190, 20)
        Me.UserNameLabel.TabIndex = 0
        Me.UserNameLabel.Text = "ユーザー名 (成績の印刷に使用)"
        '
        'UserNameTextBox
        '
        Me.UserNameTextBox.Location = New System.Drawing.Point(20, 42)
        Me.UserNameTextBox.Name = "UserNameTextBox"
        Me.UserNameTextBox.Size = New System.Drawing.Size(440, 28)
        Me.UserNameTextBox.TabIndex = 1
        '
        'ResultDataFolderLabel
        '
        Me.ResultDataFolderLabel.AutoSize = True
        Me.ResultDataFolderLabel.Location = New System.Drawing.Point(16, 86)
        Me.ResultDataFolderLabel.Name = "ResultDataFolderLabel"
        Me.ResultDataFolderLabel.Size = New System.Drawing.Size(190, 20)
        Me.ResultDataFolderLabel.TabIndex = 2
        Me.ResultDataFolderLabel.Text = "成績データの保存先フォルダ"
        '
        'ResultDataFolderTextBox
        '
        Me.ResultDataFolderTextBox.Location = New System.Drawing.Point(20, 112)
        Me.ResultDataFolderTextBox.Name = "ResultDataFolderTextBox"
        Me.ResultDataFolderTextBox.ReadOnly = True
        Me.ResultDataFolderTextBox.Size = New System.Drawing.Size(440, 28)
        Me.ResultDataFolderTextBox.TabIndex = 3
        '
        'BrowseButton
        '
        Me.BrowseButton.Location = New System.Drawing.Point(470, 108)
        Me.BrowseButton.Name = "BrowseButton"
        Me.BrowseButton.Size = New System.Drawing.Size(90, 36)
        Me.BrowseButton.TabIndex = 4
        Me.BrowseButton.Text = "参照..."
        Me.BrowseButton.UseVisualStyleBackColor = True
        '
        'OKButton
        '
        Me.OKButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OKButton.Location = New System.Drawing.Point(310, 162)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(120, 36)
        Me.OKButton.TabIndex = 5
        Me.OKButton.Text = "OK"
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'CancelSettingsButton
        '
        Me.CancelSettingsButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelSettingsButton.Location = New System.Drawing.Point(440, 162)
        Me.CancelSettingsButton.Name = "CancelSettingsButton"
        Me.CancelSettingsButton.Size = New System.Drawing.Size(120, 36)
        Me.CancelSettingsButton.TabIndex = 6
        Me.CancelSettingsButton.Text = "キャンセル"
        Me.CancelSettingsButton.UseVisualStyleBackColor = True
        '
        'ResultDataFolderBrowserDialog
        '
        Me.ResultDataFolderBrowserDialog.Description = "成績データなどが保存されるフォルダを選択してください。"
        '
        'SettingsForm
        '
        Me.AcceptButton = Me.OKButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelSettingsButton
        Me.ClientSize = New System.Drawing.Size(580, 214)
        Me.Controls.Add(Me.CancelSettingsButton)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.BrowseButton)
        Me.Controls.Add(Me.ResultDataFolderTextBox)
        Me.Controls.Add(Me.ResultDataFolderLabel)
        Me.Controls.Add(Me.UserNameTextBox)
        Me.Controls.Add(Me.UserNameLabel)
        Me.Font = New System.Drawing.Font("Meiryo UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(5)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SettingsForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "オプション"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents UserNameLabel As System.Windows.Forms.Label
    Friend WithEvents UserNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ResultDataFolderLabel As System.Windows.Forms.Label
    Friend WithEvents ResultDataFolderTextBox As System.Windows.Forms.TextBox
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents CancelSettingsButton As System.Windows.Forms.Button
    Friend WithEvents ResultDataFolderBrowserDialog As System.Windows.Forms.FolderBrowserDialog
End Class
