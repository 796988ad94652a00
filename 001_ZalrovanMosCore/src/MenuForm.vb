' Acts as the menu window: the constructor loads one dataset, gives it to three panels and to the
' TestManager singleton, and subscribes to test and update events. Menu buttons switch the visible
' panel by bringing it to the front, or they open modal dialogs. Starting a test hides and
' minimizes this form, and the TestManager finished, aborted and errored events bring it back
' through ShowWindow. The result detail panel can rebuild a stored result document in the work
' folder, open it in PowerPoint or Access on the right half of the screen, and show the result
' images on the left half. Shown starts a thread that reloads update information, and the
' update-changed handler writes the update count into the button caption.
Imports System.IO

Public Class MenuForm

    ''' <summary>このフォームのデータセットソース</summary>
    Private ReadOnly _dataset As MosDataSet

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New()
        Me.InitializeComponent()
        Me.ApplyResources()
        ' _dataset must be assigned before ApplyDataSet, because that method passes this same
        ' instance to the panels and to TestManager.Instance; handlers are attached only after the
        ' data source is in place.
        Me._dataset = DataSetUtility.GetDataSet()
        Me.ApplyDataSet()
        Me.ApplyHandler()
    End Sub

    ''' <summary>
    ''' リソース適用
    ''' </summary>
    ''' <remarks>コンストラクタから呼び出されます。</remarks>
    Private Sub ApplyResources()
        ' The settings button is forced visible here, whatever the designer set.
        Me.SettingsButton.Visible = True
        Me.Icon = AssemblyUtility.GetResourceMosIcon(Nothing)
        Me.Text = AssemblyUtility.GetFormText(Me)
        Me.MenuPanel.BackColor = AssemblyUtility.GetBaseColor(Nothing)
        Me.TitlePictureBox.Image = AssemblyUtility.GetResourceBitmap(ResourcePropertyName.Title)
        FormUtility.ApplyResourcesColorToFlatButton(Me.TestListButton)
        FormUtility.ApplyResourcesColorToFlatButton(Me.ResultHistoryButton)
        FormUtility.ApplyResourcesColorToFlatButton(Me.SettingsButton)
        FormUtility.ApplyResourcesColorToFlatButton(Me.ExitButton)
        FormUtility.ApplyResourcesColorToFlatButton(Me.AboutButton)
        FormUtility.ApplyResourcesColorToFlatButton(Me.AttentionButton)
        ' Trial builds both hide and disable the update button, so it can never be clicked; other
        ' builds give it the same flat-button colours as the rest of the menu.
        If Main.IsTrial Then
            Me.UpdateButton.Enabled = False
            Me.UpdateButton.Visible = False
        Else
            FormUtility.ApplyResourcesColorToFlatButton(Me.UpdateButton)
        End If

        ' The attention button is visible and enabled only if the attention file exists when the
        ' form is built; the file is not checked again later.
        Dim exists As Boolean = FileUtility.GetAttensionFileInfo().Exists
        Me.AttentionButton.Visible = exists
        Me.AttentionButton.Enabled = exists
    End Sub

    ''' <summary>
    ''' このフォームのデータセットをソースとして設定します
    ''' </summary>
    Private Sub ApplyDataSet()

        'Set datasource only want.
        Me.MainTestPanel.DataSource = Me._dataset
        ' This method also runs after each finished test, so every call points the panels and the
        ' manager back at the same _dataset again.
        Me.MainTestResultPanel.DataSource = Me._dataset
        Me.MainTestResultDetailPanel.DataSource = Me._dataset

        'Set datasource to manager.
        TestManager.Instance.DataSource = Me._dataset
    End Sub

    ''' <summary>
    ''' ハンドラーを適用します
    ''' </summary>
    ''' <remarks>コンストラクタから呼び出されます。</remarks>
    Private Sub ApplyHandler()
        ' The handlers are attached to singletons and are not removed anywhere in this class, so
        ' those singletons keep a reference to this form.
        AddHandler TestManager.Instance.TestFinished, AddressOf Me.TestManager_TestFinished
        AddHandler TestManager.Instance.TestAborted, AddressOf Me.TestManager_TestAborted
        AddHandler TestManager.Instance.TestErrored, AddressOf Me.TestManager_TestErrored
        AddHandler UpdateManager.Instance.UpdateInfoChanged, AddressOf Me.UpdateManager_UpdateInfoChanged
    End Sub

#Region " メニュー関連コントロールのクリックハンドラー "

    ''' <summary>
    ''' テスト”一覧”ボタンクリック時処理
    ''' </summary>
    Private Sub TestListButton_Click(sender As Object, e As System.EventArgs) Handles TestListButton.Click
        ' The menu panels sit on top of each other, and BringToFront decides which one the user
        ' sees.
        Me.MainTestPanel.BringToFront()
    End Sub

    ''' <summary>
    ''' ”成績一覧”ボタンクリック時処理
    ''' </summary>
    Private Sub ResultHistoryButton_Click(sender As Object, e As System.EventArgs) Handles ResultHistoryButton.Click
        Me.MainTestResultPanel.BringToFront()
    End Sub

    ''' <summary>
    ''' ”設定”ボタンクリック時処理
    ''' </summary>
    Private Sub SettingsButton_Click(sender As Object, e As System.EventArgs) Handles SettingsButton.Click
        ' The dialog result is read but no follow-up depends on it; the Using block disposes the
        ' form once the dialog closes.
        Using settingsf As SettingsForm = New SettingsForm()
            If settingsf.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            End If
        End Using
    End Sub

    ''' <summary>
    ''' ”終了”ボタンクリック時処理
    ''' </summary>
    Private Sub ExitButton_Click(sender As Object, e As System.EventArgs) Handles ExitButton.Click
        Application.Exit()
    End Sub

    ''' <summary>
    ''' "利用上の注意点"ボタンクリック時処理
    ''' </summary>
    Private Sub AttentionButton_Click(sender As Object, e As EventArgs) Handles AttentionButton.Click
        Using form As AttentionForm = New AttentionForm()
            form.StartPosition = FormStartPosition.CenterScreen
            form.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>
    ''' "バージョン情報"ボタンクリック時処理
    ''' </summary>
    Private Sub AboutButton_Click(sender As Object, e As System.EventArgs) Handles AboutButton.Click
        Using aboutf As AboutForm = New AboutForm()
            aboutf.StartPosition = FormStartPosition.CenterScreen
            aboutf.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>
    ''' "更新プログラムの確認"ボタンクリック時処理
    ''' </summary>
    Private Sub UpdateButton_Click(sender As Object, e As EventArgs) Handles UpdateButton.Click
        ' ApplyUpdates runs before the panel is shown, so the panel's contents are refreshed
        ' before it becomes visible.
        Me.MainUpdatePanel.ApplyUpdates()
        Me.MainUpdatePanel.BringToFront()
    End Sub

#End Region

    Private Sub MenuForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Focus goes to the first test tile only when the list has at least one control; with zero
        ' tiles nothing is focused.
        If 0 < Me.MainTestPanel.TestListFlowLayoutPanel.Controls.Count Then
            Me.MainTestPanel.TestListFlowLayoutPanel.Controls(0).Focus()
        End If

        ' The reload runs on its own thread, so showing the menu does not wait for the support
        ' site.
        Dim th As Threading.Thread = New Threading.Thread(AddressOf UpdateManager.Instance.ReloadUpdateInfoBySupportSite)
        th.Start()
    End Sub

#Region "テストマネージャー関連ハンドラー"

    ''' <summary>
    ''' テスト実施後のハンドラー
    ''' </summary>
    Private Sub TestManager_TestFinished(ByVal testContent As TestContent)

        'ここでテスト終了後処理を行う
        'テストマネージャーが起動時に持ったデータセットを
        '常にソースフォームに戻します
        Me.ApplyDataSet()

        'MAIN画面を表示する
        Me.ShowWindow()

        ' Only a non-null content in Real mode jumps to that result's detail panel; for other
        ' modes the menu shows whichever panel was already in front.
        If testContent IsNot Nothing AndAlso testContent.TestMode = TestMode.Real Then
            Me.MainTestResultDetailPanel.TestResultId = testContent.TestResultId
            Me.MainTestResultDetailPanel.BringToFront()
        End If
    End Sub

    ''' <summary>
    ''' テスト中断後のハンドラー
    ''' </summary>
    Private Sub TestManager_TestAborted(ByVal testContent As TestContent)

        'MAIN画面を表示する
        Me.ShowWindow()
    End Sub

    ''' <summary>
    ''' テストエラー時のハンドラー
    ''' </summary>
    Private Sub TestManager_TestErrored(ByVal testContent As TestContent)

        'MAIN画面を表示する
        Me.ShowWindow()
    End Sub

#End Region

    ''' <summary>
    ''' The debugger steps over this handler instead of into it.
    ''' </summary>
    <DebuggerStepThrough()>
    Private Sub UpdateManager_UpdateInfoChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Any exception is swallowed, and the caption keeps its previous text.
        Try
            If UpdateManager.Instance.UpdateInfo Is Nothing Then
                Me.UpdateButton.Text = "更新プログラムの確認"
                Exit Sub
            End If

            ' The caption counts rows in the update table: with 3 rows it reads "更新プログラムの確認 (3)",
            ' and with 0 rows or no update info it reads the plain text.
            Dim updatecont As Integer = UpdateManager.Instance.UpdateInfo.UpdateInfo.Rows.Count
            If updatecont = 0 Then
                Me.UpdateButton.Text = "更新プログラムの確認"
            Else
                Me.UpdateButton.Text = String.Format("更新プログラムの確認 ({0})", updatecont)
            End If
        Catch ex As Exception
            '処置なし
        End Try
    End Sub

#Region "メニュー表示時用パネルのイベントハンドラー"

    ''' <summary>
    ''' 成績一覧から選択された行に該当する成績詳細(MainTestResultDetailPanel)を
    ''' 最前面に表示します。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub MainTestResultPanel_SelectedResultRow(sender As Object, e As TestResultPanel.SelectedResultRowEventArgs) Handles MainTestResultPanel.SelectedResultRow
        ' The id is set before the report tab is selected and the panel is raised, so the tab and
        ' the panel show the chosen result.
        Me.MainTestResultDetailPanel.TestResultId = e.TestResultId
        Me.MainTestResultDetailPanel.SelectResultReportTabLabel()
        Me.MainTestResultDetailPanel.BringToFront()
    End Sub


#End Region

#Region " テスト結果詳細パネルのハンドラー "

    ''' <summary>
    ''' テスト結果詳細(MainTestResultDetailPanel)で
    ''' [このテストを実施した時の画面を再現する]ボタンをクリックした時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub MainTestResultDetailPanel_ConfirmButtonClicked(ByVal sender As Object, e As ReportPanel.ConfirmButtonClickedEventArgs) Handles MainTestResultDetailPanel.ConfirmButtonClicked
        ' setwork is declared outside the Try so the Finally block can call FinalizeSettings on it
        ' even if a later step throws.
        Dim setwork As AbstractSettingsWorker = Nothing
        Try
            Me.Cursor = Cursors.WaitCursor
            '自動保存された結果文書を作業用フォルダへコピー
            My.Computer.FileSystem.CopyDirectory(FileUtility.ResultImagesPath.FullName, System.IO.Path.Combine(FileUtility.WorkPath.FullName, "ResultImages"), True)

            '結果文書を一時保存
            Dim tr As MosDataSet.TestResultRow = Me._dataset.TestResult.FindByTestResultId(e.TestResultId)
            ' Builds an image dataset for the selected result row and writes the result-images
            ' HTML from it.
            Dim rids As MosDataSet = DataSetUtility.GetResultImageDataSet(Me._dataset, tr)
            FileUtility.OutputResultImagesHtml(rids)

            'ユーザーの作成した結果文書(完成文書)
            Dim resultfi As System.IO.FileInfo = Nothing
            Dim resultex As String = String.Empty
            Dim answerfilepath As String = String.Empty

            ' True when either the stored file bytes or the stored file name is null; the bytes
            ' are written out only when both are present.
            Dim nothasworkfile As Boolean = tr.IsWorkFileNull OrElse tr.IsWorkFileNameNull

            If Not nothasworkfile Then
                ' The extension comes from the stored name, and the file name comes from
                ' ResultFileNameFormat filled with the test date (pattern "yyyyMMdd_hhmmss") and
                ' that extension. Any old file is deleted first so that FileMode.CreateNew does
                ' not fail.
                resultex = New System.IO.FileInfo(tr.WorkFileName).Extension
                resultfi = New FileInfo(Path.Combine(FileUtility.WorkPath.FullName, String.Format(My.Resources.ResultFileNameFormat, tr.TestDate.ToString("yyyyMMdd_hhmmss"), resultex)))
                If resultfi IsNot Nothing Then
                    If resultfi.Exists Then
                        resultfi.Delete()
                    End If
                    Using stream As FileStream = New FileStream(resultfi.FullName, FileMode.CreateNew, FileAccess.Write)
                        stream.Write(tr.WorkFile, 0, tr.WorkFile.Length)
                    End Using
                End If
            Else
                ' Here the name exists but the bytes do not. A file beside ResultDataPath, named
                ' with an empty extension, is copied into the work folder with the stored
                ' extension. Copy failures are ignored, which leaves no work file, and the later
                ' existence check then handles that case.
                If Not tr.IsWorkFileNameNull Then
                    resultex = New IO.FileInfo(tr.WorkFileName).Extension
                    answerfilepath = Path.Combine(Path.GetDirectoryName(FileUtility.ResultDataPath), String.Format(My.Resources.ResultFileNameFormat, tr.TestDate.ToString("yyyyMMdd_hhmmss"), String.Empty))
                    resultfi = New System.IO.FileInfo(answerfilepath)
                    'work内にコピー
                    Try
                        Dim copypath As String = Path.Combine(FileUtility.WorkPath.FullName, String.Format(My.Resources.ResultFileNameFormat, tr.TestDate.ToString("yyyyMMdd_hhmmss"), resultex))
                        resultfi.CopyTo(copypath, True)
                    Catch ex As Exception
                        'コピーできない場合は処理なし
                    End Try
                End If
            End If


            ' The screen is split in half. For a working area of 1920x1040, processW = 960,
            ' processX = 960 and processH = 1040, so Office fills the right half and the images
            ' form fills the left half, both at top 0.
            Dim workarea As Rectangle = My.Computer.Screen.WorkingArea
            Dim processW As Integer = workarea.Width \ 2
            Dim processH As Integer = workarea.Height '画面の高さ
            Dim processX As Integer = workarea.Width \ 2
            Dim resultProcess As Process = Nothing

            'Office起動
            'resultfiが作成された場合一時保存ファイルの存在確認を行う
            resultfi = New FileInfo(Path.Combine(FileUtility.WorkPath.FullName, String.Format(My.Resources.ResultFileNameFormat, tr.TestDate.ToString("yyyyMMdd_hhmmss"), resultex)))
            Dim om As AbstractOfficeManager
            ' If no result file exists, the manager is chosen from the course application's
            ' extension. Otherwise it is chosen from the file's name.
            If resultfi Is Nothing OrElse Not resultfi.Exists Then
                om = OfficeManagerFactory.GetManagerByFileExtension(AssemblyUtility.GetCourseApplicationExtension())
            Else
                om = OfficeManagerFactory.GetManagerByFileName(resultfi.Name)
            End If

            'ウィンドウ設定の準備処理
            Select Case om.ApplicationType
                ' Only PowerPoint2013 and Access2013 get a settings worker. For any other
                ' application type, neither Select block below does anything, and only the Finally
                ' block runs.
                Case ApplicationType.PowerPoint2013
                    setwork = New PowerPointSettingsWorker()
                Case ApplicationType.Access2013
                    setwork = New AccessSettingsWorker()
            End Select
            If setwork IsNot Nothing Then
                ' Window settings are prepared before Office opens the file, and the Finally block
                ' always undoes them with FinalizeSettings.
                setwork.InitializeSettings()
            End If
            'イメージ起動
            Select Case om.ApplicationType
                Case ApplicationType.PowerPoint2013
                    If resultfi IsNot Nothing AndAlso resultfi.Exists Then
                        '成績画面を調整
                        om.Open(resultfi.FullName, False)
                        ' The window is made visible before SetWindowPos moves it by its HWnd into
                        ' the right half; flags 0 means both the position and the size apply.
                        om.Visible = True
                        User32APIUtility.SetWindowPos(New IntPtr(om.HWnd), IntPtr.Zero, processX, 0, processW, processH, CType(0, User32APIUtility.SetWindowPosFlags))
                    Else
                        ' ServiceNotification shows the box even though this form may be hidden or
                        ' not in front.
                        MessageBox.Show(My.Resources.MessageResultFileNotFound, AssemblyUtility.GetApplicationName(Nothing), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification)
                    End If

                    Using imagesform As ResultImagesForm = New ResultImagesForm()
                        imagesform.NavigationUrl = FileUtility.GetResultImagesFileInfo().FullName
                        imagesform.StartPosition = FormStartPosition.Manual
                        imagesform.DesktopLocation = New Point(0, 0)
                        imagesform.Width = processW
                        imagesform.Height = processH
                        imagesform.WindowState = FormWindowState.Normal
                        ' The menu stays hidden while the modal images form is open and comes back
                        ' when it closes. The cursor is reset first, because ShowDialog blocks
                        ' until the user closes the form.
                        Me.Hide()
                        Me.Cursor = Cursors.Default
                        imagesform.ShowDialog(Me)
                        Me.Show()
                    End Using

                    Try
                        ' PowerPoint is shut down only after the images form closes, and any
                        ' errors during shutdown are ignored.
                        om.CompleteQuit()
                    Catch ex As Exception
                        '終了時のエラーは無視します
                    End Try
                Case ApplicationType.Access2013
                    If resultfi IsNot Nothing AndAlso resultfi.Exists Then
                        'ファイルを開く
                        resultProcess = Diagnostics.Process.Start(resultfi.FullName)
                        ' Process.Start returns Nothing when it starts no new process resource,
                        ' and that case is reported the same way as a missing file.
                        If resultProcess Is Nothing Then
                            MessageBox.Show(My.Resources.MessageResultFileNotFound, AssemblyUtility.GetApplicationName(Nothing), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification)
                        Else
                            '開かれるまで待つ
                            resultProcess.WaitForInputIdle()
                            ' The window title is matched against the file name without its
                            ' extension; for example, "abc.accdb" gives "abc".
                            Dim fn As String = Path.GetFileNameWithoutExtension(resultfi.Name)
                            ' Polling continues until the main window title contains the file name
                            ' without its extension. DoEvents keeps this form pumping messages
                            ' between the 100 ms sleeps, and the loop also ends when the process exits.
                            Do While Not resultProcess.HasExited AndAlso (String.IsNullOrEmpty(resultProcess.MainWindowTitle) OrElse Not resultProcess.MainWindowTitle.Contains(fn))
                                Threading.Thread.Sleep(100)
                                resultProcess.Refresh()
                                System.Windows.Forms.Application.DoEvents()
                            Loop
                            ' The window is placed only if the process is still running after the
                            ' wait, because an exited process has no window left to move.
                            If Not resultProcess.HasExited Then
                                User32APIUtility.SetWindowPos(resultProcess.MainWindowHandle, IntPtr.Zero, processX, 0, processW, processH, CType(0, User32APIUtility.SetWindowPosFlags))
                                User32APIUtility.UserForm_Initialize(resultProcess.MainWindowHandle)
                            End If
                        End If
                    Else
                        MessageBox.Show(My.Resources.MessageResultFileNotFound, AssemblyUtility.GetApplicationName(Nothing), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification)
                    End If

                    Using imagesform As ResultImagesForm = New ResultImagesForm()
                        imagesform.NavigationUrl = FileUtility.GetResultImagesFileInfo().FullName
                        imagesform.StartPosition = FormStartPosition.Manual
                        imagesform.DesktopLocation = New Point(0, 0)
                        imagesform.Width = processW
                        imagesform.Height = processH
                        Me.Hide()
                        Me.Cursor = Cursors.Default
                        imagesform.ShowDialog(Me)
                        Me.Show()
                    End Using
                    ' Access is closed through QuitAll only when this handler started a process;
                    ' errors during shutdown are ignored.
                    If Not resultProcess Is Nothing Then
                        'ファイルを閉じる
                        Try
                            OfficeManagerFactory.QuitAll()
                        Catch ex As Exception
                            '終了時のエラーは無視します
                        End Try
                    End If
            End Select
        Finally
            ' This runs on success, on error and on every early path, so the Office window
            ' settings are always restored and the wait cursor is always cleared.
            If setwork IsNot Nothing Then
                setwork.FinalizeSettings()
            End If
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' 問題回答確認ボタン(解答/動画)クリック時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub MainTestResultDetailPanel_QuestionButtonClickd(ByVal sender As Object, e As QuestionButtonClickEventArgs) Handles MainTestResultDetailPanel.QuestionButtonClickd
        Static exCntrlTabs As Dictionary(Of QuestionButtonClickType, MarkResultForm.Tabs)
        If exCntrlTabs Is Nothing Then
            exCntrlTabs = New Dictionary(Of QuestionButtonClickType, MarkResultForm.Tabs)
            exCntrlTabs.Add(QuestionButtonClickType.ViewAnswer, MarkResultForm.Tabs.StanderdAnswer)
            exCntrlTabs.Add(QuestionButtonClickType.ViewMovie, MarkResultForm.Tabs.StanderdAnswerMovie)
        End If

        Dim selectedTestResultDetail As MosDataSet.TestResultDetailRow = e.SelectedTestResultDetailRow
        ' The question is the parent row of the selected detail row, and all three actions below
        ' work on it.
        Dim q As MosDataSet.QuestionRow = selectedTestResultDetail.QuestionRow

        Select Case e.Clicktype
            Case QuestionButtonClickType.Retry
                ' Retry starts a practice run of just this question on the shared dataset.
                ' StartTest hides the menu, and the TestManager events bring it back.
                Dim tc As TestContent = New TestContent(TestMode.Practice, q, Me._dataset, False)
                Me.StartTest(tc)
            Case QuestionButtonClickType.ViewAnswer
                ' AnswerForm is a shared instance; its answer-method HTML is written before the
                ' data source is set and the form is shown modally.
                Dim af As AnswerForm = AnswerForm.Instance
                TestManager.Instance.OutputAnswerMethodHtml(q)
                af.DataSource = q
                af.ShowDialog(Me)
                af.BringToFront()
            Case QuestionButtonClickType.ViewMovie
                ' Trial builds show a message instead of playing the movie.
                If Main.IsTrial Then
                    MessageBox.Show(My.Resources.MessageTrialHasNoMovie, AssemblyUtility.GetApplicationName(Nothing), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Else
                    MovieUtility.PlayMovie(q)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' 結果の画面をプリントするページにデータセットを設定して表示する
    ''' </summary>
    Private Sub MainTestResultDetailPanel_PrintButtonClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainTestResultDetailPanel.PrintButtonClicked
        With Me.MainPrintReportPanel
            ' The result is looked up from the detail panel's current id, and the data source is
            ' set before LoadData reads it.
            .TestResult = Me._dataset.TestResult.FindByTestResultId(Me.MainTestResultDetailPanel.TestResultId)
            .DataSource = Me._dataset
            .LoadData()
            .BringToFront()
        End With
    End Sub

    ''' <summary>
    ''' このテストの〇〇の学習を再開するボタンクリック時処理
    ''' </summary>
    Private Sub MainTestResultDetailPanel_StudyButton_Clicked(ByVal sender As Object, ByVal e As TestResultDetailPanel.StudyButtonClickEventArgs) Handles MainTestResultDetailPanel.StudyButton_Clicked
        Dim content As TestContent = New TestContent(TestMode.Practice, e.Test, e.Genre, Me._dataset, False)
        Me.StartTest(content)
    End Sub

#End Region

    ''' <summary>
    ''' プリント後のイベントハンドラー
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' プリント後に表示するフォームは無いという指定。
    ''' </remarks>
    Private Sub MainPrintReportPanel_ReportPrinted(ByVal sender As Object, ByVal e As EventArgs) Handles MainPrintReportPanel.ReportPrinted
        ' After printing, the menu is raised in z-order without being activated or moved.
        Me.ShowFront()
    End Sub

    ''' <summary>
    ''' 模擬テスト開始時の処理
    ''' </summary>
    Private Sub StartTest(ByVal sender As Object, ByVal e As TestPanel.TestSelectedEventArgs) Handles MainTestPanel.TestSelected
        ' A test selected in the test panel goes through the same path as retries and study
        ' restarts.
        Me.StartTest(e.TestContent)
    End Sub
    Private Sub StartTest(ByVal content As TestContent)
        Try
            ' Each change here (minimized, invisible, off the taskbar, tool-window border) is
            ' undone by ShowWindow when a TestManager event fires. The cursor is reset in Finally
            ' even if StartTest throws.
            Me.Cursor = Cursors.WaitCursor
            Me.WindowState = FormWindowState.Minimized
            Me.Visible = False
            Me.ShowInTaskbar = False
            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedToolWindow
            TestManager.Instance.StartTest(content)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' 最前面に表示します
    ''' </summary>
    Private Sub ShowFront()
        ' Passing HWND_TOP with IgnoreMove and IgnoreResize changes only the z-order; the zero
        ' position and size are ignored, and DoNotActivate leaves focus where it is.
        User32APIUtility.SetWindowPos(MyBase.Handle, User32APIUtility.HWND_TOP, 0, 0, 0, 0, User32APIUtility.SetWindowPosFlags.IgnoreResize Or User32APIUtility.SetWindowPosFlags.IgnoreMove Or User32APIUtility.SetWindowPosFlags.DoNotActivate Or User32APIUtility.SetWindowPosFlags.ShowWindow)
    End Sub

    ''' <summary>
    ''' メニューWindowを表示します。
    ''' </summary>
    Private Sub ShowWindow()
        ' These steps reverse what StartTest changed: taskbar entry, sizable border, icon and
        ' normal state. SetForegroundWindow then asks Windows to activate the window, beyond what
        ' Focus and BringToFront do inside the application.
        Me.Show()
        Me.ShowInTaskbar = True
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
        Me.ShowIcon = True
        Me.Icon = AssemblyUtility.GetResourceMosIcon(Nothing)
        Me.WindowState = FormWindowState.Normal
        Me.Focus()
        Me.BringToFront()
        User32APIUtility.SetForegroundWindow(Me.Handle)
    End Sub

End Class
