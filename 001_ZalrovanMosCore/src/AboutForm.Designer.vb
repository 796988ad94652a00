<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class AboutForm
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
        Me.ProductLabel = New System.Windows.Forms.Label()
        Me.VersionLabel = New System.Windows.Forms.Label()
        Me.CompanyLabel = New System.Windows.Forms.Label()
        Me.CopyrightLabel = New System.Windows.Forms.Label()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'ProductLabel
        '
        Me.ProductLabel.AutoEllipsis = True
        Me.ProductLabel.Font = New System.Drawing.Font("Meiryo UI", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ProductLabel.Location = New System.Drawing.Point(20, 16)
        Me.ProductLabel.Name = "ProductLabel"
        Me.ProductLabel.Size = New System.Drawing.Size(460, 34)
        Me.ProductLabel.TabIndex = 1
        Me.ProductLabel.Text = "製品名"
        '
        'VersionLabel
        '
        Me.VersionLabel.AutoEllipsis = True
        Me.VersionLabel.Location = New System.Drawing.Point(20, 56)
        Me.VersionLabel.Name = "VersionLabel"
        Me.VersionLabel.Size = New System.Drawing.Size(460, 28)
        Me.VersionLabel.TabIndex = 2
        Me.VersionLabel.Text = "バージョン"
        '
        'CompanyLabel
        '
        Me.CompanyLabel.AutoEllipsis = True
        Me.CompanyLabel.Location = New System.Drawing.Point(20, 90)
        Me.CompanyLabel.Name = "CompanyLabel"
        Me.CompanyLabel.Size = New System.Drawing.Size(460, 28)
        Me.CompanyLabel.TabIndex = 3
        Me.CompanyLabel.Text = "会社名"
        '
        'CopyrightLabel
        '
        Me.CopyrightLabel.AutoEllipsis = True
        Me.CopyrightLabel.Location = New System.Drawing.Point(20, 124)
        Me.CopyrightLabel.Name = "CopyrightLabel"
        Me.CopyrightLabel.Size = New System.Drawing.Size(460, 28)
        Me.CopyrightLabel.TabIndex = 4
        Me.CopyrightLabel.Text = "著作権"
        '
        'OKButton
        '
        Me.OKButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OKButton.Location = New System.Drawing.Point(360, 166)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(120, 36)
        Me.OKButton.TabIndex = 0
        Me.OKButton.Text = "OK"
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'AboutForm
        '
        Me.AcceptButton = Me.OKButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.OKButton
        Me.ClientSize = New System.Drawing.Size(500, 216)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.ProductLabel)
        Me.Controls.Add(Me.VersionLabel)
        Me.Controls.Add(Me.CompanyLabel)
        Me.Controls.Add(Me.CopyrightLabel)
        Me.Font = New System.Drawing.Font("Meiryo UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(5)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AboutForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "バージョン情報"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ProductLabel As System.Windows.Forms.Label
    Friend WithEvents VersionLabel As System.Windows.Forms.Label
    Friend WithEvents CompanyLabel As System.Windows.Forms.Label
    Friend WithEvents CopyrightLabel As System.Windows.Forms.Label
    Friend WithEvents OKButton As System.Windows.Forms.Button
End Class
