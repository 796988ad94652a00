''' <summary>
''' 保存されている成績の一覧。選んだ成績の Id を SelectedResultRow で知らせます。
''' </summary>
Public Class TestResultPanel

    ''' <summary>成績を読むデータセット。設定すると一覧を作り直します。</summary>
    Public Property DataSource As MosDataSet
        Get
            Return _dataSource
        End Get
        Set(value As MosDataSet)
            _dataSource = value
            Me.LoadResults()
        End Set
    End Property
    Private _dataSource As MosDataSet

    ''' <summary>新しい成績から順に一覧に表示します。</summary>
    Private Sub LoadResults()
        ' The list is cleared before the data source is checked, so setting Nothing leaves it
        ' empty.
        Me.ResultListView.Items.Clear()
        If _dataSource Is Nothing Then Return
        ' Results are listed newest first by TestDate; each item's Tag holds the TestResultId that
        ' SelectResult reads back.
        For Each row As MosDataSet.TestResultRow In _dataSource.TestResult.OrderByDescending(Function(r) r.TestDate)
            Dim item As New ListViewItem(row.TestDate.ToString("yyyy/MM/dd HH:mm"))
            item.SubItems.Add(row.TestRow.Name)
            item.SubItems.Add(row.Point.ToString())
            item.SubItems.Add(If(row.IsSuccess, "合格", "不合格"))
            ' RequiredTime is a TimeSpan in a custom format with escaped colons, e.g. 1:05:09
            ' gives 01:05:09; hh shows only the hours part, so a whole day is not shown.
            item.SubItems.Add(row.RequiredTime.ToString("hh\:mm\:ss"))
            item.Tag = row.TestResultId
            Me.ResultListView.Items.Add(item)
        Next
    End Sub

    Private Sub SelectResult()
        ' Does nothing when no item is selected; otherwise only the first selected item is
        ' reported, whether a double-click, Enter or the detail button asked.
        If Me.ResultListView.SelectedItems.Count = 0 Then Return
        RaiseEvent SelectedResultRow(Me, New SelectedResultRowEventArgs(CInt(Me.ResultListView.SelectedItems(0).Tag)))
    End Sub

    Private Sub ResultListView_DoubleClick(sender As Object, e As EventArgs) Handles ResultListView.DoubleClick
        Me.SelectResult()
    End Sub

    Private Sub ResultListView_KeyDown(sender As Object, e As KeyEventArgs) Handles ResultListView.KeyDown
        If e.KeyCode = Keys.Enter Then Me.SelectResult()
    End Sub

    Private Sub DetailButton_Click(sender As Object, e As EventArgs) Handles DetailButton.Click
        Me.SelectResult()
    End Sub

    Public Event SelectedResultRow(sender As Object, e As SelectedResultRowEventArgs)

    ''' <summary>
    ''' 成績選択時のイベント引数
    ''' </summary>
    Public Class SelectedResultRowEventArgs
        Inherits EventArgs

        Public Sub New(testResultId As Integer)
            Me.TestResultId = testResultId
        End Sub

        ''' <summary>選ばれた成績の Id</summary>
        Public ReadOnly Property TestResultId As Integer
    End Class
End Class
