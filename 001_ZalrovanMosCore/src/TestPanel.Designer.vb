<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class TestPanel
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
        Me.TestListFlowLayoutPanel = New System.Windows.Forms.FlowLayoutPanel()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'TestListFlowLayoutPanel
        '
        Me.TestListFlowLayoutPanel.AutoScroll = True
        Me.TestListFlowLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TestListFlowLayoutPanel.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.TestListFlowLayoutPanel.Location = New System.Drawing.Point(0, 60)
        Me.TestListFlowLayoutPanel.Name = "TestListFlowLayoutPanel"
        Me.TestListFlowLayoutPanel.Padding = New System.Windows.Forms.Padding(10, 0, 0, 10)
        Me.TestListFlowLayoutPanel.Size = New System.Drawing.Size(763, 602)
        Me.TestListFlowLayoutPanel.TabIndex = 1
        Me.TestListFlowLayoutPanel.WrapContents = False
        '
        'TitleLabel
        '
        Me.TitleLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TitleLabel.Font = New System.Drawing.Font("Meiryo UI", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TitleLabel.Location = New System.Drawing.Point(0, 0)
        Me.TitleLabel.Name = "TitleLabel"
        Me.TitleLabel.Padding = New System.Windows.Forms.Padding(16, 0, 0, 0)
        Me.TitleLabel.Size = New System.Drawing.Size(763, 60)
        Me.TitleLabel.TabIndex = 0
        Me.TitleLabel.Text = "テスト実施"
        Me.TitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TestPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.TestListFlowLayoutPanel)
        Me.Controls.Add(Me.TitleLabel)
        Me.Font = New System.Drawing.Font("Meiryo UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Margin = New System.Windows.Forms.Padding(5)
        Me.Name = "TestPanel"
        Me.Size = New System.Drawing.Size(763, 662)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TestListFlowLayoutPanel As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
End Class
