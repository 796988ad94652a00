''' <summary>
''' 試験中に画面下部に表示するコマンドバー(問題番号・コース名・モード・残り時間と操作ボタン)
''' </summary>
Public Class CommandForm

    ''' <summary>資料ウィンドウ(指示文・完成例・問題ファイル・資料ファイルの一覧)</summary>
    Private WithEvents _resourcesForm As ResourcesForm

    ''' <summary>
    ''' Toggled on each click of the pause button; because it starts False, the first click pauses.
    ''' </summary>
    Private _isPause As Boolean = False

    Sub New()
        MyBase.New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' Runs after InitializeComponent, because it walks the buttons that the designer code
        ' creates.
        ApplyResources()
    End Sub

    Private Sub ApplyResources()
        Me.BackColor = AssemblyUtility.GetBaseColor(Nothing)
        ' Each control in the panel is cast to Button by the For Each, so the panel may hold only
        ' buttons.
        For Each button As Button In Me.CommandFlowLayoutPanel.Controls
            FormUtility.ApplyResourcesColorToFlatButton(button)
        Next
    End Sub

#Region "プロパティ"

    ''' <summary>現在の問題番号(1から)</summary>
    Public Property TaskIndex As Integer
        Get
            Return _taskIndex
        End Get
        Set(value As Integer)
            _taskIndex = value
            ' TaskIndex and TaskCount both rebuild the label from both fields, so they can be set
            ' in either order; index 3 and count 10 give "問題 3 / 10".
            Me.TaskLabel.Text = String.Format("問題 {0} / {1}", _taskIndex, _taskCount)
        End Set
    End Property
    Private _taskIndex As Integer

    ''' <summary>問題数</summary>
    Public Property TaskCount As Integer
        Get
            Return _taskCount
        End Get
        Set(value As Integer)
            _taskCount = value
            Me.TaskLabel.Text = String.Format("問題 {0} / {1}", _taskIndex, _taskCount)
        End Set
    End Property
    Private _taskCount As Integer

    ''' <summary>実施中のテスト(資料ウィンドウが参照します)</summary>
    Public Property TestContent As TestContent

    ''' <summary>コース名</summary>
    Public Property CourseName As String
        Get
            Return Me.CourseLabel.Text
        End Get
        Set(value As String)
            Me.CourseLabel.Text = value
        End Set
    End Property

    ''' <summary>実施モード。残り時間は本番モードでだけ表示します。</summary>
    Public Property TestMode As TestMode
        Get
            Return _testMode
        End Get
        Set(value As TestMode)
            _testMode = value
            Me.ModeLabel.Text = If(value = TestMode.Real, "本番モード", "練習モード")
            ' The time label is shown only in real mode. The movie button is shown only in
            ' practice mode, when a movie exists and the program is not a trial.
            Me.TimeLabel.Visible = (value = TestMode.Real)
            Me.MovieButton.Visible = value = TestMode.Practice AndAlso AssemblyUtility.HasMovie() AndAlso Not Main.IsTrial
        End Set
    End Property
    Private _testMode As TestMode

    ''' <summary>残り時間(制限時間を過ぎると負になります)</summary>
    Public Property RequiredTime As TimeSpan
        Get
            Return _requiredTime
        End Get
        Set(value As TimeSpan)
            _requiredTime = value
            ' Duration drops the sign, which is prefixed separately. For −65 seconds the minutes
            ' are Floor(1.083) = 1 and the seconds are 5, giving "残り時間 -01:05". For 75 minutes the
            ' label shows "75:00", because minutes are not folded into hours.
            Dim t As TimeSpan = value.Duration()
            Me.TimeLabel.Text = String.Format("残り時間 {0}{1:00}:{2:00}", If(value < TimeSpan.Zero, "-", ""), Math.Floor(t.TotalMinutes), t.Seconds)
        End Set
    End Property
    Private _requiredTime As TimeSpan

#End Region

    ''' <summary>
    ''' アクティブにせずに最前面に表示します
    ''' </summary>
    Public Sub ShowFront()
        ' The window is neither moved, resized nor activated, so the Office window keeps the focus
        ' while this bar stays on top.
        User32APIUtility.SetWindowPos(Me.Handle, User32APIUtility.HWND_TOPMOST, 0, 0, 0, 0, User32APIUtility.SetWindowPosFlags.IgnoreResize Or User32APIUtility.SetWindowPosFlags.IgnoreMove Or User32APIUtility.SetWindowPosFlags.DoNotActivate Or User32APIUtility.SetWindowPosFlags.ShowWindow)
    End Sub

#Region "ボタンのクリックハンドラー"

    Private Sub AbortTestButton_Click(sender As Object, e As EventArgs) Handles AbortTestButton.Click
        ' AbortTestClicked is raised only when the user answers Yes.
        If MessageBox.Show(Me, "テストを中断してメニューに戻りますか？", Me.CourseName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            RaiseEvent AbortTestClicked(Me, EventArgs.Empty)
        End If
    End Sub

    Private Sub ResetButton_Click(sender As Object, e As EventArgs) Handles ResetButton.Click
        ' ResetClicked is raised only when the user confirms with Yes.
        If MessageBox.Show(Me, "問題ファイルを最初の状態に戻しますか？", Me.CourseName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            RaiseEvent ResetClicked(Me, EventArgs.Empty)
        End If
    End Sub

    Private Sub TileButton_Click(sender As Object, e As EventArgs) Handles TileButton.Click
        RaiseEvent TileClicked(Me, EventArgs.Empty)
    End Sub

    Private Sub PauseTestButton_Click(sender As Object, e As EventArgs) Handles PauseTestButton.Click
        ' The button text names the next action, and the event args carry the state just entered.
        _isPause = Not _isPause
        Me.PauseTestButton.Text = If(_isPause, "再開", "一時停止")
        RaiseEvent PauseTestClicked(Me, New PauseTestClickedEventArgs(_isPause))
    End Sub

    Private Sub MarkResultButton_Click(sender As Object, e As EventArgs) Handles MarkResultButton.Click
        RaiseEvent MarkResultClicked(Me, EventArgs.Empty)
    End Sub

    Private Sub MovieButton_Click(sender As Object, e As EventArgs) Handles MovieButton.Click
        ' The movie for the current question is played before MoviePlayed is raised.
        MovieUtility.PlayMovie(Me.TestContent.CurrentQuestion)
        RaiseEvent MoviePlayed(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' 資料ウィンドウを表示します。資料ウィンドウはこのフォームが所有するので、このフォームと一緒に破棄されます。
    ''' </summary>
    Private Sub ResourcesButton_Click(sender As Object, e As EventArgs) Handles ResourcesButton.Click
        ' The window is created again when it was never made or has been disposed; with Me as its
        ' owner, it stays above this bar.
        If _resourcesForm Is Nothing OrElse _resourcesForm.IsDisposed Then
            _resourcesForm = New ResourcesForm() With {.Owner = Me}
        End If
        ' The test and the folder are reassigned on every click, so a reused window shows the
        ' current test's resources.
        _resourcesForm.TestContent = Me.TestContent
        _resourcesForm.ResourceDirectory = FileUtility.ResourcePath
        ' Restores the window if the user had minimized it.
        _resourcesForm.WindowState = FormWindowState.Normal
        _resourcesForm.Show()
        _resourcesForm.BringToFront()
    End Sub

#End Region

#Region "資料ウィンドウのハンドラー"

    Private Sub ResourcesForm_SampleImageOpend(fullName As String) Handles _resourcesForm.SampleImageOpend
        ' The sample image is shown through the shared ResultImageFormManager instead of being
        ' opened here.
        ResultImageFormManager.Instance.ShowFront(fullName)
    End Sub

    ''' <summary>
    ''' 問題ファイルと指示文は開いたままなので、整列して前面に戻します。
    ''' </summary>
    Private Sub ResourcesForm_OfficeFileOpend(fullName As String) Handles _resourcesForm.OfficeFileOpend
        RaiseEvent TileClicked(Me, EventArgs.Empty)
    End Sub

    Private Sub ResourcesForm_InstructionsOpened() Handles _resourcesForm.InstructionsOpened
        ' Opening the instructions triggers the same tiling as the tile button does.
        RaiseEvent TileClicked(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' 資料ウィンドウと、そこから開いたファイルのプログラムをこのフォームと一緒に閉じます(Mono は所有フォームを破棄しません)。
    ''' </summary>
    Private Sub CommandForm_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        ' Nothing to close when the resources window was never opened.
        If _resourcesForm Is Nothing Then Return
        ' Processes started from the resources window are closed before the window itself is
        ' disposed.
        _resourcesForm.CloseAllProcess()
        _resourcesForm.Dispose()
    End Sub

#End Region

    ''' <summary>
    ''' AbortTestClicked and ResetClicked follow a Yes confirmation. TileClicked is also raised when
    ''' the resources window opens a file or the instructions.
    ''' </summary>
    Public Event AbortTestClicked(sender As Object, e As EventArgs)
    Public Event ResetClicked(sender As Object, e As EventArgs)
    Public Event TileClicked(sender As Object, e As EventArgs)
    Public Event PauseTestClicked(sender As Object, e As PauseTestClickedEventArgs)
    Public Event MarkResultClicked(sender As Object, e As EventArgs)
    Public Event MoviePlayed(sender As Object, e As EventArgs)

    ''' <summary>
    ''' 一時停止ボタンのイベント引数
    ''' </summary>
    Public Class PauseTestClickedEventArgs
        Inherits EventArgs

        Public Sub New(isPause As Boolean)
            ' The state is captured when the args are created, so later clicks do not change args
            ' already raised.
            Me.IsPause = isPause
        End Sub

        ''' <summary>True: 一時停止した / False: 再開した</summary>
        Public ReadOnly Property IsPause As Boolean
    End Class
End Class
