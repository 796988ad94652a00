<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class PrintReportPanel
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
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.ReportTextBox = New System.Windows.Forms.TextBox()
        Me.BottomPanel = New System.Windows.Forms.Panel()
        Me.PrintButton = New System.Windows.Forms.Button()
        Me.ReportPrintDocument = New System.Drawing.Printing.PrintDocument()
        Me.ReportPrintPreviewDialog = New System.Windows.Forms.PrintPreviewDialog()
        Me.BottomPanel.SuspendLayout()
        Me.SuspendLayout()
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
        Me.TitleLabel.Text = "成績レポートの印刷"
        Me.TitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ReportTextBox
        '
        Me.ReportTextBox.BackColor = System.Drawing.Color.White
        Me.ReportTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ReportTextBox.Location = New System.Drawing.Point(0, 60)
        Me.ReportTextBox.Multiline = True
        Me.ReportTextBox.Name = "ReportTextBox"
        Me.ReportTextBox.ReadOnly = True
        Me.ReportTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.ReportTextBox.Size = New System.Drawing.Size(763, 542)
        Me.ReportTextBox.TabIndex = 1
        '
        'BottomPanel
        '
        Me.BottomPanel.Controls.Add(Me.PrintButton)
        Me.BottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BottomPanel.Location = New System.Drawing.Point(0, 602)
        Me.BottomPanel.Name = "BottomPanel"
        Me.BottomPanel.Size = New System.Drawing.Size(763, 60)
        Me.BottomPanel.TabIndex = 2
        '
        'PrintButton
        '
        Me.PrintButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrintButton.Location = New System.Drawing.Point(593, 12)
        Me.PrintButton.Name = "PrintButton"
        Me.PrintButton.Size = New System.Drawing.Size(160, 36)
        Me.PrintButton.TabIndex = 0
        Me.PrintButton.Text = "印刷プレビュー"
        Me.PrintButton.UseVisualStyleBackColor = True
        '
        'ReportPrintDocument
        '
        Me.ReportPrintDocument.DocumentName = "成績レポート"
        '
        'ReportPrintPreviewDialog
        '
        Me.ReportPrintPreviewDialog.ClientSize = New System.Drawing.Size(800, 600)
        Me.ReportPrintPreviewDialog.Document = Me.ReportPrintDocument
        Me.ReportPrintPreviewDialog.Name = "ReportPrintPreviewDialog"
        Me.ReportPrintPreviewDialog.Text = "印刷プレビュー"
        '
        'PrintReportPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.ReportTextBox)
        Me.Controls.Add(Me.BottomPanel)
        Me.Controls.Add(Me.TitleLabel)
        Me.Font = New System.Drawing.Font("Meiryo UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Margin = New System.Windows.Forms.Padding(5)
        Me.Name = "PrintReportPanel"
        Me.Size = New System.Drawing.Size(763, 662)
        Me.BottomPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
    Friend WithEvents ReportTextBox As System.Windows.Forms.TextBox
    Friend WithEvents BottomPanel As System.Windows.Forms.Panel
    Friend WithEvents PrintButton As System.Windows.Forms.Button
    Friend WithEvents ReportPrintDocument As System.Drawing.Printing.PrintDocument
    Friend WithEvents ReportPrintPreviewDialog As System.Windows.Forms.PrintPreviewDialog
End Class
