''' <summary>
''' 練習モードの採点結果を表示し、次の操作(もう一度・次の問題へ・終了)を選ばせるフォーム
''' </summary>
''' <remarks>
''' TestManager はこのフォームをモードレスで表示し、非表示になるまで待ってから NavigateOption を読みます。
''' </remarks>
Public Class MarkResultForm

    ''' <summary>解答表示のタブ</summary>
    Public Enum Tabs
        StanderdAnswer
        StanderdAnswerMovie
    End Enum

    ''' <summary>採点した問題のタスクごとの結果</summary>
    Public Property TestResultRows As List(Of MosDataSet.TestResultDetailRow)

    ''' <summary>実施中のテスト</summary>
    Public Property TestContent As TestContent

    ''' <summary>採点した問題の位置(0から)</summary>
    Public Property CurrentQuestionIndex As Integer

    ''' <summary>選ばれた次の操作</summary>
    Public ReadOnly Property NavigateOption As NavigateOption
        Get
            Return _navigateOption
        End Get
    End Property
    ''' <summary>
    ''' Defaults to ToNext, so a caller that reads this after the form is hidden without any button
    ''' being pressed treats it as moving on.
    ''' </summary>
    Private _navigateOption As NavigateOption = NavigateOption.ToNext

    Private Sub MarkResultForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' CurrentQuestionIndex counts from 0, so index 2 is shown as 問題 3.
        Me.QuestionLabel.Text = String.Format("{0}  問題 {1}", Me.TestContent.TestRow.Name, Me.CurrentQuestionIndex + 1)

        ' タスクがすべて正解の時だけ、問題を正解とします。
        Dim isSuccess As Boolean = Me.TestResultRows.All(Function(r) r.IsSuccess)
        ' All returns True for an empty list, so a question with no task rows is shown as 正解.
        Me.ResultLabel.Text = If(isSuccess, "正解", "不正解")
        Me.ResultLabel.ForeColor = If(isSuccess, Color.SeaGreen, Color.Firebrick)
        For Each row As MosDataSet.TestResultDetailRow In Me.TestResultRows
            ' One entry per task row, in the order the list holds them, with Number shown as
            ' stored.
            Me.TaskListBox.Items.Add(String.Format("タスク {0} : {1}", row.Number, If(row.IsSuccess, "○ 正解", "× 不正解")))
        Next

        ' Only the caption changes; the button still records ToNext, and what follows the last
        ' question is up to the code that reads NavigateOption.
        If Me.TestContent.CurrentIsLastQuestion Then
            Me.NextButton.Text = "メニューへ"
        End If
    End Sub

    Private Sub AnswerButton_Click(sender As Object, e As EventArgs) Handles AnswerButton.Click
        Dim q As MosDataSet.QuestionRow = Me.TestContent.CurrentQuestion
        ' The answer output is produced for the current question before AnswerForm is given that
        ' row and shown.
        TestManager.Instance.OutputAnswerMethodHtml(q)
        AnswerForm.Instance.DataSource = q
        ' The dialog is modal to this form, so the retry, next and exit buttons cannot be used
        ' until it closes.
        AnswerForm.Instance.ShowDialog(Me)
    End Sub

    Private Sub RetryButton_Click(sender As Object, e As EventArgs) Handles RetryButton.Click
        Me.Navigate(NavigateOption.ToRetry)
    End Sub

    Private Sub NextButton_Click(sender As Object, e As EventArgs) Handles NextButton.Click
        Me.Navigate(NavigateOption.ToNext)
    End Sub

    Private Sub ExitButton_Click(sender As Object, e As EventArgs) Handles ExitButton.Click
        ' Only a Yes answer records ToExit; No leaves the earlier choice in place and keeps the
        ' form visible.
        If MessageBox.Show(Me, "模擬テストを終了しますか？", Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            Me.Navigate(NavigateOption.ToExit)
        End If
    End Sub

    ''' <summary>
    ''' 選ばれた操作を記録して非表示にします(TestManager はこれを待っています)。
    ''' </summary>
    Private Sub Navigate(value As NavigateOption)
        _navigateOption = value
        ' Hide, not Close, keeps the form alive, so NavigateOption can still be read once it has
        ' disappeared.
        Me.Hide()
    End Sub

End Class
