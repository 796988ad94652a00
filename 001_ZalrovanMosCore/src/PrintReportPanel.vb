Imports System.Drawing.Printing

''' <summary>
''' 成績1件の印刷用レポート。印刷プレビューから印刷し、閉じると ReportPrinted を知らせます。
''' </summary>
Public Class PrintReportPanel

    ''' <summary>成績を読むデータセット</summary>
    Public Property DataSource As MosDataSet

    ''' <summary>印刷する成績</summary>
    Public Property TestResult As MosDataSet.TestResultRow

    ''' <summary>レポートの各行</summary>
    Private ReadOnly _lines As New List(Of String)
    ''' <summary>次のページに印刷する行の位置</summary>
    Private _printLineIndex As Integer

    ''' <summary>
    ''' TestResult のレポートを作り、画面に表示します。
    ''' </summary>
    Public Sub LoadData()
        ' TestResult must already be set, because tr.TestRow and the detail rows are read without
        ' a Nothing check.
        Dim tr As MosDataSet.TestResultRow = Me.TestResult
        ' Clearing first lets LoadData run again for another result without duplicating lines, and
        ' the print handlers page through this same list.
        _lines.Clear()
        _lines.Add(String.Format("{0} 成績レポート", AssemblyUtility.GetCourseName()))
        _lines.Add(String.Empty)
        _lines.Add(String.Format("氏名: {0}", SettingUtility.Instance.UserName))
        _lines.Add(String.Format("テスト: {0}", tr.TestRow.Name))
        _lines.Add(String.Format("実施日時: {0:yyyy/MM/dd HH:mm}", tr.TestDate))
        _lines.Add(String.Format("所要時間: {0:hh\:mm\:ss}", tr.RequiredTime))
        _lines.Add(String.Format("得点: {0} / {1} 点 (合格点 {2} 点)", tr.Point, AssemblyUtility.GetFullPoint(), AssemblyUtility.GetSuccessPoint()))
        _lines.Add(String.Format("結果: {0}", If(tr.IsSuccess, "合格", "不合格")))
        _lines.Add(String.Empty)
        _lines.Add("問題別の結果")
        ' 問題はタスクがすべて正解の時だけ正解とします(採点と同じ)。
        For Each item In From d In tr.GetTestResultDetailRows() Group d By q = d.QuestionRow Into details = Group Order By q.Number
            ' A question with no genre prints an empty genre column instead of reading GenreRow.
            Dim genre As String = If(item.q.IsGenreIdNull(), String.Empty, item.q.GenreRow.Name)
            ' A question gets ○ only when all its detail rows succeeded; for example, tasks true,
            ' true, false give ×.
            _lines.Add(String.Format("  問題 {0:00}  {1}  {2}", item.q.Number, If(item.details.All(Function(d) d.IsSuccess), "○", "×"), genre))
        Next
        Me.ReportTextBox.Lines = _lines.ToArray()
    End Sub

    Private Sub PrintButton_Click(sender As Object, e As EventArgs) Handles PrintButton.Click
        ' ShowDialog blocks until the preview closes, so ReportPrinted is raised afterwards
        ' whether or not a page was actually sent to a printer.
        Me.ReportPrintPreviewDialog.ShowDialog(Me)
        RaiseEvent ReportPrinted(Me, EventArgs.Empty)
    End Sub

    Private Sub ReportPrintDocument_BeginPrint(sender As Object, e As PrintEventArgs) Handles ReportPrintDocument.BeginPrint
        ' Each print job, whether the preview render or a print started from it, must restart from
        ' the first line.
        _printLineIndex = 0
    End Sub

    ''' <summary>
    ''' 余白の内側に、入るだけの行を印刷します。残りは次のページに印刷します。
    ''' </summary>
    Private Sub ReportPrintDocument_PrintPage(sender As Object, e As PrintPageEventArgs) Handles ReportPrintDocument.PrintPage
        ' Line spacing is 1.4 times the font height on this page's Graphics.
        Dim lineHeight As Single = Me.Font.GetHeight(e.Graphics) * 1.4F
        Dim y As Single = e.MarginBounds.Top
        ' Lines are drawn while one more fits inside the bottom margin; with 1000 units of margin
        ' height and a 20-unit line, 50 lines fit, so 120 lines print as 50, 50 and 20.
        Do While _printLineIndex < _lines.Count AndAlso y + lineHeight <= e.MarginBounds.Bottom
            e.Graphics.DrawString(_lines(_printLineIndex), Me.Font, Brushes.Black, e.MarginBounds.Left, y)
            y += lineHeight
            _printLineIndex += 1
        Loop
        ' Asking for more pages makes PrintPage run again, resuming at _printLineIndex.
        e.HasMorePages = _printLineIndex < _lines.Count
    End Sub

    Public Event ReportPrinted(sender As Object, e As EventArgs)
End Class
