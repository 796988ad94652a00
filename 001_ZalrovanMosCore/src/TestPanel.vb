''' <summary>
''' テストの一覧。テストごとに、分野別の練習・1問ずつの練習・本番モードを選んで開始します。
''' </summary>
Public Class TestPanel

    ''' <summary>一覧に表示するデータセット。設定するとテストの一覧を作り直します。</summary>
    Public Property DataSource As MosDataSet
        Get
            Return _dataSource
        End Get
        Set(value As MosDataSet)
            ' Setting the same data set again still rebuilds every tile, and Nothing leaves the
            ' list empty.
            _dataSource = value
            Me.LoadTests()
        End Set
    End Property
    Private _dataSource As MosDataSet

    Private Sub LoadTests()
        ' Old tiles are removed first, so a new data source never shows tiles of the previous one;
        ' new tiles are added in ascending Sort order.
        Me.TestListFlowLayoutPanel.Controls.Clear()
        If _dataSource Is Nothing Then Return
        For Each testRow As MosDataSet.TestRow In _dataSource.Test.OrderBy(Function(t) t.Sort)
            Me.TestListFlowLayoutPanel.Controls.Add(Me.NewTestTile(testRow))
        Next
    End Sub

    ''' <summary>
    ''' テスト1件分の表示(テスト名と、分野・問題の選択、開始ボタン)を作ります。
    ''' </summary>
    Private Function NewTestTile(testRow As MosDataSet.TestRow) As Control
        Dim tile As New GroupBox With {.Text = testRow.Name, .Size = New Size(700, 170), .Margin = New Padding(6, 6, 6, 10)}

        ' Questions are sorted by Number so that combo box index i matches questions(i) in the
        ' click handler below.
        Dim questions As List(Of MosDataSet.QuestionRow) = testRow.GetQuestionRows().OrderBy(Function(q) q.Number).ToList()
        ' Genres come only from this test's questions that have a genre, once each, ordered by
        ' genre Number; the combo box items are added from this list, so their order matches it.
        Dim genres As List(Of MosDataSet.GenreRow) = (From q In questions Where Not q.IsGenreIdNull() Select q.GenreRow).Distinct().OrderBy(Function(g) g.Number).ToList()

        ' 分野別に練習
        Dim genreComboBox As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(170, 30), .Width = 360}
        genreComboBox.Items.AddRange(genres.Select(Function(g) g.Name).ToArray())
        Dim genreButton As New Button With {.Text = "練習開始", .Location = New Point(545, 28), .Size = New Size(140, 32), .Enabled = 0 < genres.Count}
        ' The lambda reads SelectedIndex at click time, and Math.Max turns -1 (nothing selected)
        ' into the first genre; the button is disabled when there are no genres, so genres(0) is
        ' never read from an empty list.
        AddHandler genreButton.Click, Sub() Me.RaiseTestSelected(New TestContent(TestMode.Practice, testRow, genres(Math.Max(genreComboBox.SelectedIndex, 0)), _dataSource, False))

        ' 1問ずつ練習
        Dim questionComboBox As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(170, 75), .Width = 360}
        For Each q As MosDataSet.QuestionRow In questions
            ' The entry shows the target name of the question's task numbered 1; with no such task
            ' FirstOrDefault gives Nothing, and String.Format prints it as empty, e.g. "問題 03  ".
            Dim target As String = (From t In q.GetQuestionTaskRows() Where t.Number = 1 Select t.TargetName).FirstOrDefault()
            questionComboBox.Items.Add(String.Format("問題 {0:00}  {1}", q.Number, target))
        Next
        Dim questionButton As New Button With {.Text = "練習開始", .Location = New Point(545, 73), .Size = New Size(140, 32), .Enabled = 0 < questions.Count}
        ' Practising a single question uses the TestContent overload that takes a QuestionRow,
        ' while practice by genre above passes the test and the genre.
        AddHandler questionButton.Click, Sub() Me.RaiseTestSelected(New TestContent(TestMode.Practice, questions(Math.Max(questionComboBox.SelectedIndex, 0)), _dataSource, False))
        ' The first item is selected only when the list is not empty, because setting
        ' SelectedIndex to 0 on an empty ComboBox throws.
        If 0 < genres.Count Then genreComboBox.SelectedIndex = 0
        If 0 < questions.Count Then questionComboBox.SelectedIndex = 0

        ' 本番モード
        Dim realButton As New Button With {.Text = "本番モード開始", .Location = New Point(545, 118), .Size = New Size(140, 32), .Enabled = 0 < questions.Count}
        ' Real mode passes the whole test; like the single-question button, it is enabled only
        ' when the test has at least one question.
        AddHandler realButton.Click, Sub() Me.RaiseTestSelected(New TestContent(TestMode.Real, testRow, _dataSource))

        tile.Controls.Add(New Label With {.Text = "分野別に練習", .Location = New Point(16, 34), .AutoSize = True})
        tile.Controls.Add(genreComboBox)
        tile.Controls.Add(genreButton)
        tile.Controls.Add(New Label With {.Text = "1問ずつ練習", .Location = New Point(16, 79), .AutoSize = True})
        tile.Controls.Add(questionComboBox)
        tile.Controls.Add(questionButton)
        ' The time limit is read from AssemblyUtility once, when the tile is built.
        tile.Controls.Add(New Label With {.Text = String.Format("本番モード (制限時間 {0} 分)", AssemblyUtility.GetRealModeTimeLimit()), .Location = New Point(16, 124), .AutoSize = True})
        tile.Controls.Add(realButton)
        Return tile
    End Function

    ''' <summary>
    ''' All three buttons go through here, so listeners get one TestSelected event that carries the
    ''' TestContent to start.
    ''' </summary>
    Private Sub RaiseTestSelected(content As TestContent)
        RaiseEvent TestSelected(Me, New TestSelectedEventArgs(content))
    End Sub

    Public Event TestSelected(sender As Object, e As TestSelectedEventArgs)

    ''' <summary>
    ''' テスト選択時のイベント引数
    ''' </summary>
    Public Class TestSelectedEventArgs
        Inherits EventArgs

        Public Sub New(testContent As TestContent)
            Me.TestContent = testContent
        End Sub

        ''' <summary>開始するテスト</summary>
        Public ReadOnly Property TestContent As TestContent
    End Class
End Class
