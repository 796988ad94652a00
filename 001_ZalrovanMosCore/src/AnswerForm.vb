''' <summary>
''' 問題の解答(操作手順)を表示するフォーム
''' </summary>
''' <remarks>表示するHTMLは TestManager.OutputAnswerMethodHtml が出力します。</remarks>
Public Class AnswerForm

    Private Shared _instance As AnswerForm

    ''' <summary>共有のインスタンス(破棄されていれば作り直します)</summary>
    Public Shared ReadOnly Property Instance As AnswerForm
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New AnswerForm()
            End If
            Return _instance
        End Get
    End Property

    ''' <summary>解答を表示する問題。設定すると出力済みの解答HTMLを表示します。</summary>
    Public Property DataSource As MosDataSet.QuestionRow
        Get
            Return _dataSource
        End Get
        Set(value As MosDataSet.QuestionRow)
            _dataSource = value
            Me.Text = String.Format("解答 - 問題 {0}", value.Number)
            ' Under Mono, disposing any WebBrowser (TestManager disposes the instructions' at the end of each question)
            ' leaves every other one without navigation: this shared form takes a new browser each time it is bound.
            Me.AnswerWebBrowser.Dispose()
            Me.AnswerWebBrowser = New WebBrowser With {.Dock = DockStyle.Fill, .AllowWebBrowserDrop = False, .IsWebBrowserContextMenuEnabled = False, .WebBrowserShortcutsEnabled = False}
            Me.Controls.Add(Me.AnswerWebBrowser)
            Me.AnswerWebBrowser.Navigate(FileUtility.GetAnswerMethodFileInfo().FullName)
        End Set
    End Property
    Private _dataSource As MosDataSet.QuestionRow

End Class
