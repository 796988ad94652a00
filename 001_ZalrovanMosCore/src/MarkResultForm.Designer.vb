<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class MarkResultForm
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
        Me.QuestionLabel = New System.Windows.Forms.Label()
        Me.ResultLabel = New System.Windows.Forms.Label()
        Me.TaskListBox = New System.Windows.Forms.ListBox()
        Me.AnswerButton = New System.Windows.Forms.Button()
        Me.RetryButton = New System.Windows.Forms.Button()
        Me.NextButton = New System.Windows.Forms.Button()
        Me.ExitButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'QuestionLabel
        '
        Me.QuestionLabel.AutoEllipsis = True
        Me.QuestionLabel.Location = New System.Drawing.Point(16, 12)
        Me.QuestionLabel.Name = "QuestionLabel"
        Me.QuestionLabel.Size = New System.Drawing.Size(550, 28)
        Me.QuestionLabel.TabIndex = 0
        Me.QuestionLabel.Text = "問題"
        '
        'ResultLabel
        '
        Me.ResultLabel.Font = New System.Drawing.Font("Meiryo UI", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ResultLabel.Location = New System.Drawing.Point(16, 44)
        Me.ResultLabel.Name = "ResultLabel"
        Me.ResultLabel.Size = New System.Drawing.Size(550, 50)
        Me.ResultLabel.TabIndex = 1
        Me.ResultLabel.Text = "正解"
        Me.ResultLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TaskListBox
        '
        Me.TaskListBox.FormattingEnabled = True
        Me.TaskListBox.ItemHeight = 20
        Me.TaskListBox.Location = New System.Drawing.Point(20, 100)
        Me.TaskListBox.Name = "TaskListBox"
        Me.TaskListBox.SelectionMode = System.Windows.Forms.SelectionMode.None
        Me.TaskListBox.Size = New System.Drawing.Size(546, 124)
        Me.TaskListBox.TabIndex = 2
        '
        'AnswerButton
        '
        Me.AnswerButton.Location = New System.Drawing.Point(20, 236)
        Me.AnswerButton.Name = "AnswerButton"
        Me.AnswerButton.Size = New System.Drawing.Size(150, 36)
        Me.AnswerButton.TabIndex = 3
        Me.AnswerButton.Text = "解答を見る"
        Me.AnswerButton.UseVisualStyleBackColor = True
        '
        'RetryButton
        '
        Me.RetryButton.Location = New System.Drawing.Point(190, 236)
        Me.RetryButton.Name = "RetryButton"
        Me.RetryButton.Size = New System.Drawing.Size(116, 36)
        Me.RetryButton.TabIndex = 4
        Me.RetryButton.Text = "もう一度"
        Me.RetryButton.UseVisualStyleBackColor = True
        '
        'NextButton
        '
        Me.NextButton.Location = New System.Drawing.Point(320, 236)
        Me.NextButton.Name = "NextButton"
        Me.NextButton.Size = New System.Drawing.Size(116, 36)
        Me.NextButton.TabIndex = 5
        Me.NextButton.Text = "次の問題へ"
        Me.NextButton.UseVisualStyleBackColor = True
        '
        'ExitButton
        '
        Me.ExitButton.Location = New System.Drawing.Point(450, 236)
        Me.ExitButton.Name = "ExitButton"
        Me.ExitButton.Size = New System.Drawing.Size(116, 36)
        Me.ExitButton.TabIndex = 6
        Me.ExitButton.Text = "終了"
        Me.ExitButton.UseVisualStyleBackColor = True
        '
        'MarkResultForm
        '
        Me.AcceptButton = Me.NextButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(586, 286)
        Me.ControlBox = False
        Me.Controls.Add(Me.ExitButton)
        Me.Controls.Add(Me.NextButton)
        Me.Controls.Add(Me.RetryButton)
        Me.Controls.Add(Me.AnswerButton)
        Me.Controls.Add(Me.TaskListBox)
        Me.Controls.Add(Me.ResultLabel)
        Me.Controls.Add(Me.QuestionLabel)
        Me.Font = New System.Drawing.Font("Meiryo UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(5)
        Me.Name = "MarkResultForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "採点結果"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents QuestionLabel As System.Windows.Forms.Label
    Friend WithEvents ResultLabel As System.Windows.Forms.Label
    Friend WithEvents TaskListBox As System.Windows.Forms.ListBox
    Friend WithEvents AnswerButton As System.Windows.Forms.Button
    Friend WithEvents RetryButton As System.Windows.Forms.Button
    Friend WithEvents NextButton As System.Windows.Forms.Button
    Friend WithEvents ExitButton As System.Windows.Forms.Button
End Class
