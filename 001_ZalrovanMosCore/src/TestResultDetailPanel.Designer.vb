<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class TestResultDetailPanel
    Inherits Zalrovan.Mos.Core.ReportPanel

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
        Me.TabPanel = New System.Windows.Forms.Panel()
        Me.ResultReportTabLabel = New System.Windows.Forms.Label()
        Me.StudyTabLabel = New System.Windows.Forms.Label()
        Me.PrintButton = New System.Windows.Forms.Button()
        Me.DetailDataGridView = New System.Windows.Forms.DataGridView()
        Me.NumberColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GenreColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SuccessColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RetryColumn = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.ViewAnswerColumn = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.ViewMovieColumn = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.StudyFlowLayoutPanel = New System.Windows.Forms.FlowLayoutPanel()
        Me.TabPanel.SuspendLayout()
        CType(Me.DetailDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabPanel
        '
        Me.TabPanel.Controls.Add(Me.PrintButton)
        Me.TabPanel.Controls.Add(Me.StudyTabLabel)
        Me.TabPanel.Controls.Add(Me.ResultReportTabLabel)
        Me.TabPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TabPanel.Location = New System.Drawing.Point(0, 200)
        Me.TabPanel.Name = "TabPanel"
        Me.TabPanel.Size = New System.Drawing.Size(763, 44)
        Me.TabPanel.TabIndex = 1
        '
        'ResultReportTabLabel
        '
        Me.ResultReportTabLabel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ResultReportTabLabel.Location = New System.Drawing.Point(20, 8)
        Me.ResultReportTabLabel.Name = "ResultReportTabLabel"
        Me.ResultReportTabLabel.Size = New System.Drawing.Size(160, 36)
        Me.ResultReportTabLabel.TabIndex = 0
        Me.ResultReportTabLabel.Text = "問題別の結果"
        Me.ResultReportTabLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'StudyTabLabel
        '
        Me.StudyTabLabel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.StudyTabLabel.Location = New System.Drawing.Point(184, 8)
        Me.StudyTabLabel.Name = "StudyTabLabel"
        Me.StudyTabLabel.Size = New System.Drawing.Size(160, 36)
        Me.StudyTabLabel.TabIndex = 1
        Me.StudyTabLabel.Text = "分野別の学習"
        Me.StudyTabLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PrintButton
        '
        Me.PrintButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrintButton.Location = New System.Drawing.Point(623, 4)
        Me.PrintButton.Name = "PrintButton"
        Me.PrintButton.Size = New System.Drawing.Size(120, 36)
        Me.PrintButton.TabIndex = 2
        Me.PrintButton.Text = "印刷"
        Me.PrintButton.UseVisualStyleBackColor = True
        '
        'DetailDataGridView
        '
        Me.DetailDataGridView.AllowUserToAddRows = False
        Me.DetailDataGridView.AllowUserToDeleteRows = False
        Me.DetailDataGridView.AllowUserToResizeRows = False
        Me.DetailDataGridView.BackgroundColor = System.Drawing.Color.White
        Me.DetailDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.NumberColumn, Me.GenreColumn, Me.SuccessColumn, Me.RetryColumn, Me.ViewAnswerColumn, Me.ViewMovieColumn})
        Me.DetailDataGridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DetailDataGridView.Location = New System.Drawing.Point(0, 244)
        Me.DetailDataGridView.MultiSelect = False
        Me.DetailDataGridView.Name = "DetailDataGridView"
        Me.DetailDataGridView.ReadOnly = True
        Me.DetailDataGridView.RowHeadersVisible = False
        Me.DetailDataGridView.RowTemplate.Height = 32
        Me.DetailDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DetailDataGridView.Size = New System.Drawing.Size(763, 418)
        Me.DetailDataGridView.TabIndex = 2
        '
        'NumberColumn
        '
        Me.NumberColumn.HeaderText = "問題"
        Me.NumberColumn.Name = "NumberColumn"
        Me.NumberColumn.ReadOnly = True
        Me.NumberColumn.Width = 70
        '
        'GenreColumn
        '
        Me.GenreColumn.HeaderText = "分野"
        Me.GenreColumn.Name = "GenreColumn"
        Me.GenreColumn.ReadOnly = True
        Me.GenreColumn.Width = 230
        '
        'SuccessColumn
        '
        Me.SuccessColumn.HeaderText = "結果"
        Me.SuccessColumn.Name = "SuccessColumn"
        Me.SuccessColumn.ReadOnly = True
        Me.SuccessColumn.Width = 70
        '
        'RetryColumn
        '
        Me.RetryColumn.HeaderText = "やり直し"
        Me.RetryColumn.Name = "RetryColumn"
        Me.RetryColumn.ReadOnly = True
        Me.RetryColumn.Text = "やり直し"
        Me.RetryColumn.UseColumnTextForButtonValue = True
        Me.RetryColumn.Width = 90
        '
        'ViewAnswerColumn
        '
        Me.ViewAnswerColumn.HeaderText = "解答"
        Me.ViewAnswerColumn.Name = "ViewAnswerColumn"
        Me.ViewAnswerColumn.ReadOnly = True
        Me.ViewAnswerColumn.Text = "解答"
        Me.ViewAnswerColumn.UseColumnTextForButtonValue = True
        Me.ViewAnswerColumn.Width = 80
        '
        'ViewMovieColumn
        '
        Me.ViewMovieColumn.HeaderText = "動画"
        Me.ViewMovieColumn.Name = "ViewMovieColumn"
        Me.ViewMovieColumn.ReadOnly = True
        Me.ViewMovieColumn.Text = "動画"
        Me.ViewMovieColumn.UseColumnTextForButtonValue = True
        Me.ViewMovieColumn.Width = 80
        '
        'StudyFlowLayoutPanel
        '
        Me.StudyFlowLayoutPanel.AutoScroll = True
        Me.StudyFlowLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StudyFlowLayoutPanel.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.StudyFlowLayoutPanel.Location = New System.Drawing.Point(0, 244)
        Me.StudyFlowLayoutPanel.Name = "StudyFlowLayoutPanel"
        Me.StudyFlowLayoutPanel.Padding = New System.Windows.Forms.Padding(14, 6, 0, 0)
        Me.StudyFlowLayoutPanel.Size = New System.Drawing.Size(763, 418)
        Me.StudyFlowLayoutPanel.TabIndex = 3
        Me.StudyFlowLayoutPanel.Visible = False
        Me.StudyFlowLayoutPanel.WrapContents = False
        '
        'TestResultDetailPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 20.0!)
        Me.Controls.Add(Me.StudyFlowLayoutPanel)
        Me.Controls.Add(Me.DetailDataGridView)
        Me.Controls.Add(Me.TabPanel)
        Me.Name = "TestResultDetailPanel"
        Me.Controls.SetChildIndex(Me.ReportHeaderPanel, 3)
        Me.TabPanel.ResumeLayout(False)
        CType(Me.DetailDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabPanel As System.Windows.Forms.Panel
    Friend WithEvents ResultReportTabLabel As System.Windows.Forms.Label
    Friend WithEvents StudyTabLabel As System.Windows.Forms.Label
    Friend WithEvents PrintButton As System.Windows.Forms.Button
    Friend WithEvents DetailDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents NumberColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GenreColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SuccessColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents RetryColumn As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents ViewAnswerColumn As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents ViewMovieColumn As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents StudyFlowLayoutPanel As System.Windows.Forms.FlowLayoutPanel
End Class
