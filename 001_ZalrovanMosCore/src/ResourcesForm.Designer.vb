<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ResourcesForm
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ResourcesForm))
        Me.ResourcesListView = New System.Windows.Forms.ListView()
        Me.FileIconImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'ResourcesListView
        '
        Me.ResourcesListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ResourcesListView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.ResourcesListView.Location = New System.Drawing.Point(0, 0)
        Me.ResourcesListView.Margin = New System.Windows.Forms.Padding(5)
        Me.ResourcesListView.MultiSelect = False
        Me.ResourcesListView.Name = "ResourcesListView"
        Me.ResourcesListView.Size = New System.Drawing.Size(284, 262)
        Me.ResourcesListView.SmallImageList = Me.FileIconImageList
        Me.ResourcesListView.TabIndex = 0
        Me.ResourcesListView.UseCompatibleStateImageBehavior = False
        Me.ResourcesListView.View = System.Windows.Forms.View.Details
        '
        'FileIconImageList
        '
        Me.FileIconImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.FileIconImageList.ImageSize = New System.Drawing.Size(16, 16)
        Me.FileIconImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'ResourcesForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 262)
        Me.Controls.Add(Me.ResourcesListView)
        Me.Font = New System.Drawing.Font("Meiryo UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(5)
        Me.Name = "ResourcesForm"
        Me.ShowInTaskbar = False
        Me.Text = "データ"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ResourcesListView As System.Windows.Forms.ListView
    Friend WithEvents FileIconImageList As System.Windows.Forms.ImageList

End Class
