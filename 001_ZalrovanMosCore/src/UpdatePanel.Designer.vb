<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class UpdatePanel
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
        Me.CurrentVersionLabel = New System.Windows.Forms.Label()
        Me.UpdateListView = New System.Windows.Forms.ListView()
        Me.VersionColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.FileNameColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.MessageLabel = New System.Windows.Forms.Label()
        Me.UpdateButton = New System.Windows.Forms.Button()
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
        Me.TitleLabel.Text = "更新プログラムの確認"
        Me.TitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CurrentVersionLabel
        '
        Me.CurrentVersionLabel.AutoSize = True
        Me.CurrentVersionLabel.Location = New System.Drawing.Point(20, 70)
        Me.CurrentVersionLabel.Name = "CurrentVersionLabel"
        Me.CurrentVersionLabel.Size = New System.Drawing.Size(200, 20)
        Me.CurrentVersionLabel.TabIndex = 1
        Me.CurrentVersionLabel.Text = "現在のバージョン"
        '
        'UpdateListView
        '
        Me.UpdateListView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UpdateListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.VersionColumnHeader, Me.FileNameColumnHeader})
        Me.UpdateListView.FullRowSelect = True
        Me.UpdateListView.Location = New System.Drawing.Point(20, 140)
        Me.UpdateListView.Name = "UpdateListView"
        Me.UpdateListView.Size = New System.Drawing.Size(720, 300)
        Me.UpdateListView.TabIndex = 3
        Me.UpdateListView.UseCompatibleStateImageBehavior = False
        Me.UpdateListView.View = System.Windows.Forms.View.Details
        '
        'VersionColumnHeader
        '
        Me.VersionColumnHeader.Text = "バージョン"
        Me.VersionColumnHeader.Width = 150
        '
        'FileNameColumnHeader
        '
        Me.FileNameColumnHeader.Text = "ファイル"
        Me.FileNameColumnHeader.Width = 450
        '
        'MessageLabel
        '
        Me.MessageLabel.AutoSize = True
        Me.MessageLabel.Location = New System.Drawing.Point(20, 105)
        Me.MessageLabel.Name = "MessageLabel"
        Me.MessageLabel.Size = New System.Drawing.Size(300, 20)
        Me.MessageLabel.TabIndex = 2
        Me.MessageLabel.Text = "新しい更新プログラムはありません。"
        '
        'UpdateButton
        '
        Me.UpdateButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UpdateButton.Location = New System.Drawing.Point(540, 456)
        Me.UpdateButton.Name = "UpdateButton"
        Me.UpdateButton.Size = New System.Drawing.Size(200, 40)
        Me.UpdateButton.TabIndex = 4
        Me.UpdateButton.Text = "更新プログラムを適用"
        Me.UpdateButton.UseVisualStyleBackColor = True
        '
        'UpdatePanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.UpdateButton)
        Me.Controls.Add(Me.MessageLabel)
        Me.Controls.Add(Me.UpdateListView)
        Me.Controls.Add(Me.CurrentVersionLabel)
        Me.Controls.Add(Me.TitleLabel)
        Me.Font = New System.Drawing.Font("Meiryo UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Margin = New System.Windows.Forms.Padding(5)
        Me.Name = "UpdatePanel"
        Me.Size = New System.Drawing.Size(763, 662)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
    Friend WithEvents CurrentVersionLabel As System.Windows.Forms.Label
    Friend WithEvents UpdateListView As System.Windows.Forms.ListView
    Friend WithEvents VersionColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents FileNameColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents MessageLabel As System.Windows.Forms.Label
    Friend WithEvents UpdateButton As System.Windows.Forms.Button
End Class
