Imports System.Collections.ObjectModel

''' <summary>
''' コアの開始点。コース側のMainから呼ばれ、メニューを表示してアプリケーションの終了まで戻りません。
''' </summary>
Public Class Main
    ''' <summary>
    ''' Starts as an empty read-only list, so CommandLineArgs is not Nothing before Main runs.
    ''' </summary>
    Private Shared _commandLineArgs As New ReadOnlyCollection(Of String)(New List(Of String))
    Private Shared _isTrial As Boolean

    ''' <summary>起動時のコマンドライン引数 (/Q n、/L [path])</summary>
    Public Shared ReadOnly Property CommandLineArgs As ReadOnlyCollection(Of String)
        Get
            Return _commandLineArgs
        End Get
    End Property

    ''' <summary>体験版として起動したか</summary>
    Public Shared ReadOnly Property IsTrial As Boolean
        Get
            Return _isTrial
        End Get
    End Property

    Public Shared Sub Main(args As ReadOnlyCollection(Of String), isTrial As Boolean)
        ' Both shared values are set before MenuForm is created, so its constructor and Load
        ' handler can already read them.
        _commandLineArgs = args
        _isTrial = isTrial
        Application.EnableVisualStyles()
        ' Application.Run blocks here, running the message loop until the MenuForm closes.
        Application.Run(New MenuForm())
    End Sub
End Class
