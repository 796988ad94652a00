<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class InstructionsForm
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
        Me.InstructionsWebBrowser = New System.Windows.Forms.WebBrowser()
        Me.SuspendLayout()
        '
        'InstructionsWebBrowser
        '
        Me.InstructionsWebBrowser.AllowWebBrowserDrop = False
        Me.InstructionsWebBrowser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.InstructionsWebBrowser.IsWebBrowserContextMenuEnabled = False
        Me.InstructionsWebBrowser.Location = New System.Drawing.Point(0, 0)
        Me.InstructionsWebBrowser.MinimumSize = New System.Drawing.Size(20, 20)
        Me.InstructionsWebBrowser.Name = "InstructionsWebBrowser"
        Me.InstructionsWebBrowser.Size = New System.Drawing.Size(784, 461)
        Me.InstructionsWebBrowser.TabIndex = 0
        Me.InstructionsWebBrowser.WebBrowserShortcutsEnabled = False
        '
        'InstructionsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 461)
        Me.Controls.Add(Me.InstructionsWebBrowser)
        Me.Font = New System.Drawing.Font("Meiryo UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Margin = New System.Windows.Forms.Padding(5)
        Me.Name = "InstructionsForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "問題"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents InstructionsWebBrowser As System.Windows.Forms.WebBrowser
End Class
