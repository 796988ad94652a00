<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ReportPanel
    Inherits System.Windows.Forms.UserControl

    'UserControl はコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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
        Me.ReportHeaderPanel = New System.Windows.Forms.Panel()
        Me.TestNameLabel = New System.Windows.Forms.Label()
        Me.TestDateLabel = New System.Windows.Forms.Label()
        Me.RequiredTimeLabel = New System.Windows.Forms.Label()
        Me.PointLabel = New System.Windows.Forms.Label()
        Me.SuccessLabel = New System.Windows.Forms.Label()
        Me.ConfirmButton = New System.Windows.Forms.Button()
        Me.ReportHeaderPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ReportHeaderPanel
        '
        Me.ReportHeaderPanel.Controls.Add(Me.ConfirmButton)
        Me.ReportHeaderPanel.Controls.Add(Me.TestNameLabel)
        Me.ReportHeaderPanel.Controls.Add(Me.TestDateLabel)
        Me.ReportHeaderPanel.Controls.Add(Me.RequiredTimeLabel)
        Me.ReportHeaderPanel.Controls.Add(Me.PointLabel)
        Me.ReportHeaderPanel.Controls.Add(Me.SuccessLabel)
        Me.ReportHeaderPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ReportHeaderPanel.Location = New System.Drawing.Point(0, 0)
        Me.ReportHeaderPanel.Name = "ReportHeaderPanel"
        Me.ReportHeaderPanel.Size = New System.Drawing.Size(763, 200)
        Me.ReportHeaderPanel.TabIndex = 0
        '
        'TestNameLabel
        '
        Me.TestNameLabel.AutoEllipsis = True
        Me.TestNameLabel.Font = New System.Drawing.Font("Meiryo UI", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TestNameLabel.Location = New System.Drawing.Point(16, 10)
        Me.TestNameLabel.Name = "TestNameLabel"
        Me.TestNameLabel.Size = New System.Drawing.Size(560, 40)
        Me.TestNameLabel.TabIndex = 1
        Me.TestNameLabel.Text = "テスト名"
        '
        'TestDateLabel
        '
        Me.TestDateLabel.AutoEllipsis = True
        Me.TestDateLabel.Location = New System.Drawing.Point(20, 56)
        Me.TestDateLabel.Name = "TestDateLabel"
        Me.TestDateLabel.Size = New System.Drawing.Size(540, 26)
        Me.TestDateLabel.TabIndex = 2
        Me.TestDateLabel.Text = "実施日時"
        '
        'RequiredTimeLabel
        '
        Me.RequiredTimeLabel.AutoEllipsis = True
        Me.RequiredTimeLabel.Location = New System.Drawing.Point(20, 84)
        Me.RequiredTimeLabel.Name = "RequiredTimeLabel"
        Me.RequiredTimeLabel.Size = New System.Drawing.Size(540, 26)
        Me.RequiredTimeLabel.TabIndex = 3
        Me.RequiredTimeLabel.Text = "所要時間"
        '
        'PointLabel
        '
        Me.PointLabel.AutoSize = True
        Me.PointLabel.Font = New System.Drawing.Font("Meiryo UI", 16.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.PointLabel.Location = New System.Drawing.Point(20, 114)
        Me.PointLabel.Name = "PointLabel"
        Me.PointLabel.Size = New System.Drawing.Size(300, 30)
        Me.PointLabel.TabIndex = 4
        Me.PointLabel.Text = "得点"
        '
        'SuccessLabel
        '
        Me.SuccessLabel.AutoSize = True
        Me.SuccessLabel.Font = New System.Drawing.Font("Meiryo UI", 16.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.SuccessLabel.Location = New System.Drawing.Point(330, 114)
        Me.SuccessLabel.Name = "SuccessLabel"
        Me.SuccessLabel.Size = New System.Drawing.Size(200, 30)
        Me.SuccessLabel.TabIndex = 5
        Me.SuccessLabel.Text = "合格"
        '
        'ConfirmButton
        '
        Me.ConfirmButton.Location = New System.Drawing.Point(20, 152)
        Me.ConfirmButton.Name = "ConfirmButton"
        Me.ConfirmButton.Size = New System.Drawing.Size(420, 38)
        Me.ConfirmButton.TabIndex = 0
        Me.ConfirmButton.Text = "このテストを実施した時の画面を再現する"
        Me.ConfirmButton.UseVisualStyleBackColor = True
        '
        'ReportPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.ReportHeaderPanel)
        Me.Font = New System.Drawing.Font("Meiryo UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Margin = New System.Windows.Forms.Padding(5)
        Me.Name = "ReportPanel"
        Me.Size = New System.Drawing.Size(763, 662)
        Me.ReportHeaderPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ReportHeaderPanel As System.Windows.Forms.Panel
    Friend WithEvents TestNameLabel As System.Windows.Forms.Label
    Friend WithEvents TestDateLabel As System.Windows.Forms.Label
    Friend WithEvents RequiredTimeLabel As System.Windows.Forms.Label
    Friend WithEvents PointLabel As System.Windows.Forms.Label
    Friend WithEvents SuccessLabel As System.Windows.Forms.Label
    Friend WithEvents ConfirmButton As System.Windows.Forms.Button
End Class
