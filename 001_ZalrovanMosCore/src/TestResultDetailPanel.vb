''' <summary>
''' 成績1件の詳細。問題別の結果(やり直し・解答・動画)と、分野別の学習、印刷を行います。
''' </summary>
Public Class TestResultDetailPanel

    ''' <summary>
    ''' 概要に加え、問題別の結果と分野別の学習の一覧を作ります。
    ''' </summary>
    Protected Overrides Sub LoadReport()
        ' The base summary is built first; the two lists below are rebuilt only when a TestResult
        ' is set.
        MyBase.LoadReport()
        Dim tr As MosDataSet.TestResultRow = Me.TestResult
        If tr Is Nothing Then Return
        Me.DetailDataGridView.Rows.Clear()
        Me.StudyFlowLayoutPanel.Controls.Clear()
        ' The movie button column is shown only when AssemblyUtility.HasMovie is true.
        Me.ViewMovieColumn.Visible = AssemblyUtility.HasMovie()

        ' 問題はタスクがすべて正解の時だけ正解とします(採点と同じ)。
        Dim questions = From d In tr.GetTestResultDetailRows() Group d By q = d.QuestionRow Into details = Group Order By q.Number
                        Select Question = q, Detail = details.First(), IsSuccess = details.All(Function(d) d.IsSuccess)
        ' questions is a deferred query, so it is evaluated here and again in the genre loop
        ' below; each item is one question in Number order with its first detail row, and
        ' IsSuccess is true only if every row succeeded, e.g. 3 tasks with 2 right shows ×.
        For Each item In questions
            Dim genre As String = If(item.Question.IsGenreIdNull(), String.Empty, item.Question.GenreRow.Name)
            Dim index As Integer = Me.DetailDataGridView.Rows.Add(String.Format("{0:00}", item.Question.Number), genre, If(item.IsSuccess, "○", "×"))
            ' The row's Tag keeps the question's first detail row, and the cell click handler
            ' sends it back as SelectedTestResultDetailRow.
            Me.DetailDataGridView.Rows(index).Tag = item.Detail
        Next

        ' Questions without a genre are left out of the study list; each genre line counts correct
        ' questions over all of that genre's questions, e.g. 2 of 3 shows "(正解 2 / 3 問)".
        For Each genreItem In From item In questions Where Not item.Question.IsGenreIdNull() Group item By g = item.Question.GenreRow Into items = Group Order By g.Number
            Dim genreRow As MosDataSet.GenreRow = genreItem.g
            Dim row As New Panel With {.Size = New Size(700, 44)}
            row.Controls.Add(New Label With {.Text = String.Format("{0}  (正解 {1} / {2} 問)", genreRow.Name, genreItem.items.Count(Function(i) i.IsSuccess), genreItem.items.Count()), .Location = New Point(0, 10), .Size = New Size(520, 26), .AutoEllipsis = True})
            Dim studyButton As New Button With {.Text = "この分野を学習", .Location = New Point(530, 4), .Size = New Size(160, 36)}
            ' The lambda captures tr and this iteration's genreRow, so each button reports its own
            ' genre together with the result's test.
            AddHandler studyButton.Click, Sub() RaiseEvent StudyButton_Clicked(Me, New StudyButtonClickEventArgs(tr.TestRow, genreRow))
            row.Controls.Add(studyButton)
            Me.StudyFlowLayoutPanel.Controls.Add(row)
        Next
    End Sub

    ''' <summary>
    ''' 「問題別の結果」タブを選びます。
    ''' </summary>
    Public Sub SelectResultReportTabLabel()
        Me.SelectTab(True)
    End Sub

    ''' <summary>
    ''' Switches between the two views by visibility, then paints the chosen tab label in the base
    ''' colour with white text and the other in grey.
    ''' </summary>
    Private Sub SelectTab(isResultReport As Boolean)
        Me.DetailDataGridView.Visible = isResultReport
        Me.StudyFlowLayoutPanel.Visible = Not isResultReport
        Dim selected As Label = If(isResultReport, Me.ResultReportTabLabel, Me.StudyTabLabel)
        Dim other As Label = If(isResultReport, Me.StudyTabLabel, Me.ResultReportTabLabel)
        selected.BackColor = AssemblyUtility.GetBaseColor(Nothing)
        selected.ForeColor = Color.White
        other.BackColor = Color.Gainsboro
        other.ForeColor = Color.FromArgb(64, 64, 64)
    End Sub

    Private Sub TestResultDetailPanel_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Each time the panel loads, it starts on the result tab.
        Me.SelectTab(True)
    End Sub

    Private Sub ResultReportTabLabel_Click(sender As Object, e As EventArgs) Handles ResultReportTabLabel.Click
        Me.SelectTab(True)
    End Sub

    Private Sub StudyTabLabel_Click(sender As Object, e As EventArgs) Handles StudyTabLabel.Click
        Me.SelectTab(False)
    End Sub

    Private Sub PrintButton_Click(sender As Object, e As EventArgs) Handles PrintButton.Click
        RaiseEvent PrintButtonClicked(Me, EventArgs.Empty)
    End Sub

    Private Sub DetailDataGridView_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DetailDataGridView.CellContentClick
        ' A click on a header cell has row index -1 and is ignored.
        If e.RowIndex < 0 Then Return
        Dim clickType As QuestionButtonClickType
        ' The clicked column is matched by name; clicks in the number, genre or mark columns raise
        ' nothing.
        Select Case Me.DetailDataGridView.Columns(e.ColumnIndex).Name
            Case Me.RetryColumn.Name
                clickType = QuestionButtonClickType.Retry
            Case Me.ViewAnswerColumn.Name
                clickType = QuestionButtonClickType.ViewAnswer
            Case Me.ViewMovieColumn.Name
                clickType = QuestionButtonClickType.ViewMovie
            Case Else
                Return
        End Select
        ' Passes the stored detail row and the kind of button to the listeners.
        RaiseEvent QuestionButtonClickd(Me, New QuestionButtonClickEventArgs(Me.DetailDataGridView.Rows(e.RowIndex).Tag, clickType))
    End Sub

    Public Event QuestionButtonClickd(sender As Object, e As QuestionButtonClickEventArgs)
    Public Event PrintButtonClicked(sender As Object, e As EventArgs)
    Public Event StudyButton_Clicked(sender As Object, e As StudyButtonClickEventArgs)

    ''' <summary>
    ''' 分野別の学習ボタンのイベント引数
    ''' </summary>
    Public Class StudyButtonClickEventArgs
        Inherits EventArgs

        Public Sub New(test As MosDataSet.TestRow, genre As MosDataSet.GenreRow)
            Me.Test = test
            Me.Genre = genre
        End Sub

        ''' <summary>成績のテスト</summary>
        Public ReadOnly Property Test As MosDataSet.TestRow
        ''' <summary>学習する分野</summary>
        Public ReadOnly Property Genre As MosDataSet.GenreRow
    End Class
End Class

''' <summary>
''' 成績詳細の問題ボタン(やり直し・解答・動画)のイベント引数
''' </summary>
Public Class QuestionButtonClickEventArgs
    Inherits EventArgs

    Public Sub New(selectedTestResultDetailRow As MosDataSet.TestResultDetailRow, clicktype As QuestionButtonClickType)
        Me.SelectedTestResultDetailRow = selectedTestResultDetailRow
        Me.Clicktype = clicktype
    End Sub

    ''' <summary>ボタンを押した問題の成績行</summary>
    Public ReadOnly Property SelectedTestResultDetailRow As MosDataSet.TestResultDetailRow
    ''' <summary>押したボタンの種別</summary>
    Public ReadOnly Property Clicktype As QuestionButtonClickType
End Class
