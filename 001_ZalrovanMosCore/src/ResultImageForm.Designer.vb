<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ResultImageForm
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ResultImageForm))
        Me.ResultImagePanel = New System.Windows.Forms.Panel()
        Me.ImageWebBrowser = New System.Windows.Forms.WebBrowser()
        Me.ResultImagePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ResultImagePanel
        '
        Me.ResultImagePanel.AutoScroll = True
        Me.ResultImagePanel.Controls.Add(Me.ImageWebBrowser)
        Me.ResultImagePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ResultImagePanel.Location = New System.Drawing.Point(0, 0)
        Me.ResultImagePanel.Margin = New System.Windows.Forms.Padding(5)
        Me.ResultImagePanel.Name = "ResultImagePanel"
        Me.ResultImagePanel.Size = New System.Drawing.Size(284, 262)
        Me.ResultImagePanel.TabIndex = 0
        '
        'ImageWebBrowser
        '
        Me.ImageWebBrowser.AllowWebBrowserDrop = False
        Me.ImageWebBrowser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ImageWebBrowser.IsWebBrowserContextMenuEnabled = False
        Me.ImageWebBrowser.Location = New System.Drawing.Point(0, 0)
        Me.ImageWebBrowser.MinimumSize = New System.Drawing.Size(20, 20)
        Me.ImageWebBrowser.Name = "ImageWebBrowser"
        Me.ImageWebBrowser.Size = New System.Drawing.Size(284, 262)
        Me.ImageWebBrowser.TabIndex = 0
        Me.ImageWebBrowser.WebBrowserShortcutsEnabled = False
        '
        'ResultImageForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 262)
        Me.Controls.Add(Me.ResultImagePanel)
        Me.Font = New System.Drawing.Font("Meiryo UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(5)
        Me.Name = "ResultImageForm"
        Me.ShowInTaskbar = False
        Me.Text = "サンプル"
        Me.ResultImagePanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ResultImagePanel As System.Windows.Forms.Panel
    Friend WithEvents ImageWebBrowser As System.Windows.Forms.WebBrowser
End Class
