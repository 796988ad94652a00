<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class CommandForm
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
        Me.InfoFlowLayoutPanel = New System.Windows.Forms.FlowLayoutPanel()
        Me.TaskLabel = New System.Windows.Forms.Label()
        Me.CourseLabel = New System.Windows.Forms.Label()
        Me.ModeLabel = New System.Windows.Forms.Label()
        Me.TimeLabel = New System.Windows.Forms.Label()
        Me.CommandFlowLayoutPanel = New System.Windows.Forms.FlowLayoutPanel()
        Me.ResourcesButton = New System.Windows.Forms.Button()
        Me.MovieButton = New System.Windows.Forms.Button()
        Me.AbortTestButton = New System.Windows.Forms.Button()
        Me.ResetButton = New System.Windows.Forms.Button()
        Me.TileButton = New System.Windows.Forms.Button()
        Me.PauseTestButton = New System.Windows.Forms.Button()
        Me.MarkResultButton = New System.Windows.Forms.Button()
        Me.InfoFlowLayoutPanel.SuspendLayout()
        Me.CommandFlowLayoutPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'InfoFlowLayoutPanel
        '
        Me.InfoFlowLayoutPanel.Controls.Add(Me.TaskLabel)
        Me.InfoFlowLayoutPanel.Controls.Add(Me.CourseLabel)
        Me.InfoFlowLayoutPanel.Controls.Add(Me.ModeLabel)
        Me.InfoFlowLayoutPanel.Controls.Add(Me.TimeLabel)
        Me.InfoFlowLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.InfoFlowLayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me.InfoFlowLayoutPanel.Name = "InfoFlowLayoutPanel"
        Me.InfoFlowLayoutPanel.Size = New System.Drawing.Size(396, 42)
        Me.InfoFlowLayoutPanel.TabIndex = 1
        Me.InfoFlowLayoutPanel.WrapContents = False
        '
        'TaskLabel
        '
        Me.TaskLabel.AutoSize = True
        Me.TaskLabel.ForeColor = System.Drawing.Color.White
        Me.TaskLabel.Margin = New System.Windows.Forms.Padding(12, 11, 12, 0)
        Me.TaskLabel.Name = "TaskLabel"
        Me.TaskLabel.TabIndex = 0
        Me.TaskLabel.Text = "問題 1 / 1"
        '
        'CourseLabel
        '
        Me.CourseLabel.AutoSize = True
        Me.CourseLabel.ForeColor = System.Drawing.Color.White
        Me.CourseLabel.Margin = New System.Windows.Forms.Padding(12, 11, 12, 0)
        Me.CourseLabel.Name = "CourseLabel"
        Me.CourseLabel.TabIndex = 1
        Me.CourseLabel.Text = "Access 2013"
        '
        'ModeLabel
        '
        Me.ModeLabel.AutoSize = True
        Me.ModeLabel.ForeColor = System.Drawing.Color.White
        Me.ModeLabel.Margin = New System.Windows.Forms.Padding(12, 11, 12, 0)
        Me.ModeLabel.Name = "ModeLabel"
        Me.ModeLabel.TabIndex = 2
        Me.ModeLabel.Text = "練習モード"
        '
        'TimeLabel
        '
        Me.TimeLabel.AutoSize = True
        Me.TimeLabel.ForeColor = System.Drawing.Color.White
        Me.TimeLabel.Margin = New System.Windows.Forms.Padding(12, 11, 12, 0)
        Me.TimeLabel.Name = "TimeLabel"
        Me.TimeLabel.TabIndex = 3
        Me.TimeLabel.Text = "残り時間 50:00"
        '
        'CommandFlowLayoutPanel
        '
        Me.CommandFlowLayoutPanel.AutoSize = True
        Me.CommandFlowLayoutPanel.Controls.Add(Me.ResourcesButton)
        Me.CommandFlowLayoutPanel.Controls.Add(Me.MovieButton)
        Me.CommandFlowLayoutPanel.Controls.Add(Me.AbortTestButton)
        Me.CommandFlowLayoutPanel.Controls.Add(Me.ResetButton)
        Me.CommandFlowLayoutPanel.Controls.Add(Me.TileButton)
        Me.CommandFlowLayoutPanel.Controls.Add(Me.PauseTestButton)
        Me.CommandFlowLayoutPanel.Controls.Add(Me.MarkResultButton)
        Me.CommandFlowLayoutPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.CommandFlowLayoutPanel.Location = New System.Drawing.Point(396, 0)
        Me.CommandFlowLayoutPanel.Name = "CommandFlowLayoutPanel"
        Me.CommandFlowLayoutPanel.Size = New System.Drawing.Size(628, 42)
        Me.CommandFlowLayoutPanel.TabIndex = 0
        Me.CommandFlowLayoutPanel.WrapContents = False
        '
        'ResourcesButton
        '
        Me.ResourcesButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ResourcesButton.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.ResourcesButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ResourcesButton.ForeColor = System.Drawing.Color.White
        Me.ResourcesButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ResourcesButton.Name = "ResourcesButton"
        Me.ResourcesButton.Size = New System.Drawing.Size(84, 34)
        Me.ResourcesButton.TabIndex = 0
        Me.ResourcesButton.Text = "資料"
        Me.ResourcesButton.UseVisualStyleBackColor = False
        '
        'MovieButton
        '
        Me.MovieButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.MovieButton.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.MovieButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.MovieButton.ForeColor = System.Drawing.Color.White
        Me.MovieButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MovieButton.Name = "MovieButton"
        Me.MovieButton.Size = New System.Drawing.Size(84, 34)
        Me.MovieButton.TabIndex = 1
        Me.MovieButton.Text = "動画"
        Me.MovieButton.UseVisualStyleBackColor = False
        Me.MovieButton.Visible = False
        '
        'AbortTestButton
        '
        Me.AbortTestButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.AbortTestButton.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.AbortTestButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.AbortTestButton.ForeColor = System.Drawing.Color.White
        Me.AbortTestButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.AbortTestButton.Name = "AbortTestButton"
        Me.AbortTestButton.Size = New System.Drawing.Size(84, 34)
        Me.AbortTestButton.TabIndex = 2
        Me.AbortTestButton.Text = "中断"
        Me.AbortTestButton.UseVisualStyleBackColor = False
        '
        'ResetButton
        '
        Me.ResetButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ResetButton.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.ResetButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ResetButton.ForeColor = System.Drawing.Color.White
        Me.ResetButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ResetButton.Name = "ResetButton"
        Me.ResetButton.Size = New System.Drawing.Size(84, 34)
        Me.ResetButton.TabIndex = 3
        Me.ResetButton.Text = "リセット"
        Me.ResetButton.UseVisualStyleBackColor = False
        '
        'TileButton
        '
        Me.TileButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.TileButton.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.TileButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.TileButton.ForeColor = System.Drawing.Color.White
        Me.TileButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TileButton.Name = "TileButton"
        Me.TileButton.Size = New System.Drawing.Size(84, 34)
        Me.TileButton.TabIndex = 4
        Me.TileButton.Text = "整列"
        Me.TileButton.UseVisualStyleBackColor = False
        '
        'PauseTestButton
        '
        Me.PauseTestButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PauseTestButton.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.PauseTestButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.PauseTestButton.ForeColor = System.Drawing.Color.White
        Me.PauseTestButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.PauseTestButton.Name = "PauseTestButton"
        Me.PauseTestButton.Size = New System.Drawing.Size(84, 34)
        Me.PauseTestButton.TabIndex = 5
        Me.PauseTestButton.Text = "一時停止"
        Me.PauseTestButton.UseVisualStyleBackColor = False
        '
        'MarkResultButton
        '
        Me.MarkResultButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.MarkResultButton.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.MarkResultButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.MarkResultButton.ForeColor = System.Drawing.Color.White
        Me.MarkResultButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MarkResultButton.Name = "MarkResultButton"
        Me.MarkResultButton.Size = New System.Drawing.Size(84, 34)
        Me.MarkResultButton.TabIndex = 6
        Me.MarkResultButton.Text = "採点"
        Me.MarkResultButton.UseVisualStyleBackColor = False
        '
        'CommandForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 17.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(143, Byte), Integer), CType(CType(151, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1024, 42)
        Me.Controls.Add(Me.InfoFlowLayoutPanel)
        Me.Controls.Add(Me.CommandFlowLayoutPanel)
        Me.Font = New System.Drawing.Font("Meiryo UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "CommandForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "コマンド"
        Me.TopMost = True
        Me.InfoFlowLayoutPanel.ResumeLayout(False)
        Me.InfoFlowLayoutPanel.PerformLayout()
        Me.CommandFlowLayoutPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents InfoFlowLayoutPanel As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents TaskLabel As System.Windows.Forms.Label
    Friend WithEvents CourseLabel As System.Windows.Forms.Label
    Friend WithEvents ModeLabel As System.Windows.Forms.Label
    Friend WithEvents TimeLabel As System.Windows.Forms.Label
    Friend WithEvents CommandFlowLayoutPanel As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents ResourcesButton As System.Windows.Forms.Button
    Friend WithEvents MovieButton As System.Windows.Forms.Button
    Friend WithEvents AbortTestButton As System.Windows.Forms.Button
    Friend WithEvents ResetButton As System.Windows.Forms.Button
    Friend WithEvents TileButton As System.Windows.Forms.Button
    Friend WithEvents PauseTestButton As System.Windows.Forms.Button
    Friend WithEvents MarkResultButton As System.Windows.Forms.Button
End Class
