<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class TestResultPanel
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
        Me.ResultListView = New System.Windows.Forms.ListView()
        Me.TestDateColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.TestNameColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.PointColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.SuccessColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.RequiredTimeColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.BottomPanel = New System.Windows.Forms.Panel()
        Me.DetailButton = New System.Windows.Forms.Button()
        Me.HintLabel = New System.Windows.Forms.Label()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.BottomPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ResultListView
        '
        Me.ResultListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.TestDateColumnHeader, Me.TestNameColumnHeader, Me.PointColumnHeader, Me.SuccessColumnHeader, Me.RequiredTimeColumnHeader})
        Me.ResultListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ResultListView.FullRowSelect = True
        Me.ResultListView.HideSelection = False
        Me.ResultListView.Location = New System.Drawing.Point(0, 60)
        Me.ResultListView.MultiSelect = False
        Me.ResultListView.Name = "ResultListView"
        Me.ResultListView.Size = New System.Drawing.Size(763, 542)
        Me.ResultListView.TabIndex = 1
        Me.ResultListView.UseCompatibleStateImageBehavior = False
        Me.ResultListView.View = System.Windows.Forms.View.Details
        '
        'TestDateColumnHeader
        '
        Me.TestDateColumnHeader.Text = "実施日時"
        Me.TestDateColumnHeader.Width = 170
        '
        'TestNameColumnHeader
        '
        Me.TestNameColumnHeader.Text = "テスト"
        Me.TestNameColumnHeader.Width = 250
        '
        'PointColumnHeader
        '
        Me.PointColumnHeader.Text = "得点"
        Me.PointColumnHeader.Width = 80
        '
        'SuccessColumnHeader
        '
        Me.SuccessColumnHeader.Text = "結果"
        Me.SuccessColumnHeader.Width = 80
        '
        'RequiredTimeColumnHeader
        '
        Me.RequiredTimeColumnHeader.Text = "所要時間"
        Me.RequiredTimeColumnHeader.Width = 110
        '
        'BottomPanel
        '
        Me.BottomPanel.Controls.Add(Me.HintLabel)
        Me.BottomPanel.Controls.Add(Me.DetailButton)
        Me.BottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BottomPanel.Location = New System.Drawing.Point(0, 602)
        Me.BottomPanel.Name = "BottomPanel"
        Me.BottomPanel.Size = New System.Drawing.Size(763, 60)
        Me.BottomPanel.TabIndex = 2
        '
        'DetailButton
        '
        Me.DetailButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DetailButton.Location = New System.Drawing.Point(593, 12)
        Me.DetailButton.Name = "DetailButton"
        Me.DetailButton.Size = New System.Drawing.Size(160, 36)
        Me.DetailButton.TabIndex = 0
        Me.DetailButton.Text = "成績の詳細を表示"
        Me.DetailButton.UseVisualStyleBackColor = True
        '
        'HintLabel
        '
        Me.HintLabel.AutoSize = True
        Me.HintLabel.Location = New System.Drawing.Point(12, 20)
        Me.HintLabel.Name = "HintLabel"
        Me.HintLabel.Size = New System.Drawing.Size(400, 20)
        Me.HintLabel.TabIndex = 1
        Me.HintLabel.Text = "本番モードで実施したテストの成績です。行を選んで詳細を表示します。"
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
        Me.TitleLabel.Text = "成績の確認と復習"
        Me.TitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TestResultPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.ResultListView)
        Me.Controls.Add(Me.BottomPanel)
        Me.Controls.Add(Me.TitleLabel)
        Me.Font = New System.Drawing.Font("Meiryo UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Margin = New System.Windows.Forms.Padding(5)
        Me.Name = "TestResultPanel"
        Me.Size = New System.Drawing.Size(763, 662)
        Me.BottomPanel.ResumeLayout(False)
        Me.BottomPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ResultListView As System.Windows.Forms.ListView
    Friend WithEvents TestDateColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents TestNameColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents PointColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents SuccessColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents RequiredTimeColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents BottomPanel As System.Windows.Forms.Panel
    Friend WithEvents DetailButton As System.Windows.Forms.Button
    Friend WithEvents HintLabel As System.Windows.Forms.Label
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
End Class
