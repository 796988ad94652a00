''' <summary>
''' 成績の再現時に、完成例の画像(HTML)を表示するフォーム
''' </summary>
Public Class ResultImagesForm

    ''' <summary>表示するHTMLのパス。設定するとその場で表示します。</summary>
    Public Property NavigationUrl As String
        Get
            Return _navigationUrl
        End Get
        Set(value As String)
            _navigationUrl = value
            ' The setter navigates on every assignment, even when the same path is set again, so
            ' each assignment reloads the page at once.
            Me.ResultImagesWebBrowser.Navigate(value)
        End Set
    End Property
    Private _navigationUrl As String

End Class
