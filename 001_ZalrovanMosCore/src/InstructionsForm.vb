''' <summary>
''' 問題の指示文(HTML)を表示するフォーム
''' </summary>
Public Class InstructionsForm

    Sub New()
        MyBase.New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' Runs after InitializeComponent, so the title set here replaces any title set during
        ' component setup.
        ApplyResources()
    End Sub

    Private Sub ApplyResources()
        Me.Text = AssemblyUtility.GetFormText(Me)
    End Sub

    ''' <summary>表示する指示文のパス。設定するとその場で表示します。</summary>
    Public Property NavigationUrl As String
        Get
            Return _navigationUrl
        End Get
        Set(value As String)
            ' The path is stored before navigating, so the getter returns the requested path while
            ' the page is still loading or even if loading fails.
            _navigationUrl = value
            Me.InstructionsWebBrowser.Navigate(value)
        End Set
    End Property
    Private _navigationUrl As String

    ''' <summary>
    ''' 最大化した時の範囲を設定します(コマンドフォームに重ならないようにするため)。
    ''' </summary>
    Public Sub SetMaximizedBounds(bounds As Rectangle)
        Me.MaximizedBounds = bounds
    End Sub

    Private Sub InstructionsForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' 試験中はユーザーが閉じても最小化するだけにします(TestManager が引き続き使うため)。
        If e.CloseReason = CloseReason.UserClosing Then
            ' Only closes started by the user are cancelled; closes from code or from Windows
            ' shutdown carry other CloseReason values and still go through.
            e.Cancel = True
            Me.WindowState = FormWindowState.Minimized
        End If
    End Sub
End Class
