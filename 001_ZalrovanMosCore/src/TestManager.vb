' Runs one practice or timed real-mode exam session against an Office application, from preparing
' the work files to saving the score. StartTest reads the command-line switches, then
' StartQuestion copies the question or test file into My Documents and runs the settings and
' startup workers. It then opens the file through an AbstractOfficeManager and tiles Office above
' the instructions and command forms. Clicks on the command form come back through the WithEvents
' handlers to mark, reset, pause, tile or abort. Marking saves and quits Office before the
' verifiers read the saved file, and real-mode results are written to DataSource.
' _currentTestContent, _currentOfficeManager, the real-mode timer and stopwatch, and the shared
' progress flags carry state between these steps.
Imports System.Text
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Xsl
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic.Compatibility.VB6

''' <summary>
''' Only one instance exists, reached through Instance, because the constructor is private. It owns
''' the Office manager, the command and instructions forms, and the real-mode clock for the test in
''' progress.
''' </summary>
Public Class TestManager
    ''' <summary>
    ''' Pixel height of the command bar that TileWindows places along the bottom of the working
    ''' area, under the instructions form.
    ''' </summary>
    Private Const CommandFormHeight As Integer = 42

#Region "自身生成シングルトン"
    Public Shared ReadOnly Property Instance As TestManager
        Get
            ' The instance is created when the type is initialized, so the forms and the course
            ' application already exist on first access.
            Return _instance
        End Get
    End Property

    ''' <summary>
    ''' Eager construction means the forms are created on whichever thread first touches the
    ''' TestManager type.
    ''' </summary>
    Private Shared ReadOnly _instance As New TestManager()

    ''' <summary>
    ''' True only while TileWindows runs, and reset in its Finally block even when tiling throws.
    ''' </summary>
    Private Shared _isTiling As Boolean = False
    ''' <summary>
    ''' Read by the ShowProgress thread on each 100 ms loop. Setting it to False lets that thread
    ''' close and dispose its progress form.
    ''' </summary>
    Private Shared _isProgresVisible As Boolean = False
    ''' <summary>
    ''' ShowProgress reads this only once, when it builds its form, so callers assign it before they
    ''' start the thread.
    ''' </summary>
    Private Shared _progressText As String = ""

    ''' <summary>
    ''' Builds both forms and reads their Handle properties, so their window handles are created
    ''' here at construction time.
    ''' </summary>
    Private Sub New()
        ' Fixed for the life of the instance, because it is worked out once from the assembly's
        ' course file extension.
        _courseApplication = GetCourseApplication()

        Me._command = New CommandForm
        ' The stored handle belongs to the first CommandForm only. HideWindows disposes that form
        ' and ShowWindows builds a new one with its own handle.
        Me._commandHandle = Me._command.Handle

        Me._instructions = New InstructionsForm()
        Me._instructionsHandle = Me._instructions.Handle
    End Sub
#End Region

#Region "プロパティ"
    ''' <summary>
    ''' Set once in the constructor, and compared in the marking handler to decide whether the
    ''' Access database path is read before Office quits.
    ''' </summary>
    Private ReadOnly _courseApplication As CourseApplication
    ''' <summary>
    ''' 対象のOfficeアプリケーション
    ''' </summary>
    Public ReadOnly Property CourseApplication As CourseApplication
        Get
            Return _courseApplication
        End Get
    End Property

    ''' <summary>
    ''' スレッド生成フォームを保持します。
    ''' </summary>
    ''' <remarks>Officeのモーダルダイアログ表示中にフォームを表示するためにOwnerプロパティを設定する必要があります。</remarks>
    Private WithEvents _dummyMainForm As Form = NewDummyMainForm()
    ''' <summary>
    ''' コマンドフォームを保持します。
    ''' </summary>
    Private WithEvents _command As CommandForm = Nothing
    ''' <summary>
    ''' コマンドフォームのハンドルを保持します。
    ''' </summary>
    Private ReadOnly _commandHandle As IntPtr
    ''' <summary>
    ''' 問題指示文フォームを保持します。
    ''' </summary>
    Private WithEvents _instructions As InstructionsForm = Nothing
    ''' <summary>
    ''' 問題指示文フォームのハンドルを保持します。
    ''' </summary>
    Private ReadOnly _instructionsHandle As IntPtr

    ''' <summary>
    ''' Replaced on every StartTest. All handlers read the mode, question index and question file
    ''' from it.
    ''' </summary>
    Private _currentTestContent As TestContent
    ''' <summary>
    ''' Assigned only in the practice branch of StartQuestion, and read back by the practice branch
    ''' of the marking handler.
    ''' </summary>
    Private _currentQuestion As MosDataSet.QuestionRow
    ''' <summary>
    ''' Declared WithEvents, so the ForceKilled handler follows whichever manager InitializeWindows
    ''' assigns last. This field is never set back to Nothing.
    ''' </summary>
    Private WithEvents _currentOfficeManager As AbstractOfficeManager

    ''' <summary>
    ''' Set from the /L switch in StartTest. When set, real-mode Access opens, and the saved result
    ''' file comes from, a debug path rather than the work copy.
    ''' </summary>
    Private _isDebugReal As Boolean = False
    ''' <summary>
    ''' Holds the file named after /L. It stays Nothing when no usable name follows the switch, and
    ''' StartTest does not clear it between tests.
    ''' </summary>
    Private _debugRealPath As FileInfo = Nothing

    ''' <summary>
    ''' 本番モード時の規定時間監視タイマー
    ''' </summary>
    Private WithEvents _realModeTimer As Timer
    ''' <summary>
    ''' 本番モード時のタイマー
    ''' </summary>
    Private _realModeStopwatch As Stopwatch

    ''' <summary>
    ''' Set by OfficeManager_SlideShowEnd and cleared by IdleAndCommandBringToFront, so the topmost
    ''' call is repeated only once per slide show end.
    ''' </summary>
    Private _isWaitingIdleAndCommandBringToFront As Boolean = False

#End Region
    ''' <summary>
    ''' Lets other code tell whether window moves are part of TileWindows, because the flag is True
    ''' only inside that method.
    ''' </summary>
    Public ReadOnly Property IsTiling As Boolean
        Get
            Return _isTiling
        End Get
    End Property

    Friend ReadOnly Property IsDebugReal As Boolean
        Get
            Return _isDebugReal
        End Get
    End Property

    Friend ReadOnly Property DebugRealPath As FileInfo
        Get
            Return _debugRealPath
        End Get
    End Property

    Public Property DataSource As MosDataSet

    Public Property Has2013 As Boolean

    ''' <summary>
    ''' Maps the course file extension to the target application, for example ".pptx" gives
    ''' PowerPoint. Any extension not listed, including an empty one, gives Unknown.
    ''' </summary>
    Private Function GetCourseApplication() As CourseApplication
        Select Case AssemblyUtility.GetCourseApplicationExtension()
            Case ".xlsx"
                Return CourseApplication.Excel
            Case ".docx"
                Return CourseApplication.Word
            Case ".pptx"
                Return CourseApplication.PowerPoint
            Case ".accdb"
                Return CourseApplication.Access
            Case Else
                Return CourseApplication.Unknown
        End Select
    End Function

    ''' <summary>
    ''' Raised after the last practice question or after real-mode results are saved. It is also
    ''' raised with Nothing when marking throws.
    ''' </summary>
    Public Event TestFinished(ByVal testContent As TestContent)
    ''' <summary>
    ''' Raised when the user aborts, and also when StartQuestion returns False because the Office
    ''' manager factory is not ready.
    ''' </summary>
    Public Event TestAborted(ByVal testContent As TestContent)
    ''' <summary>
    ''' Raised after the time limit has been reached and marking has already run through the mark
    ''' handler.
    ''' </summary>
    Public Event TestTimeLimitArrived(ByVal testContent As TestContent)
    Public Event TestErrored(ByVal testContent As TestContent)

    ''' <summary>
    ''' テストを開始します。
    ''' </summary>
    ''' <param name="testContent">開始するテスト</param>
    Public Sub StartTest(ByVal testContent As TestContent)
        ' Stored first because ResetTimer, StartTimer and StartQuestion all read the test mode
        ' from this field.
        _currentTestContent = testContent

        ' RefreshQuestions runs only when a refresh is flagged. The switches below are examined
        ' only if IsNeedRefresh is still True after that call.
        If testContent.IsNeedRefresh Then testContent.RefreshQuestions()
        ' コマンドラインスイッチ [/Q:n] を検査
        If testContent.IsNeedRefresh Then
            ' "/Q" takes the next argument as a 1-based question number. The upper-case form is
            ' looked for first, and IndexOf finds its first occurrence.
            Dim index As Integer = -1
            If Main.CommandLineArgs.Contains("/Q") = True Then
                index = Main.CommandLineArgs.IndexOf("/Q")
            ElseIf Main.CommandLineArgs.Contains("/q") = True Then
                index = Main.CommandLineArgs.IndexOf("/q")
            End If
            If -1 < index Then
                Dim numberIndex As Integer = index + 1
                Dim numberString As String = String.Empty
                ' When "/Q" is the last argument no number follows, so the empty string fails to
                ' parse and the first question is chosen.
                If Main.CommandLineArgs.Count > numberIndex Then
                    numberString = Main.CommandLineArgs(numberIndex)
                End If
                ' TryParse writes straight into CurrentQuestionIndex. For example "/Q 3" stores 3,
                ' which is then lowered to the zero-based index 2.
                Dim tryParse = Integer.TryParse(numberString, _currentTestContent.CurrentQuestionIndex)
                If tryParse = False Then
                    '数値でない場合　１問目を表示する設定
                    _currentTestContent.CurrentQuestionIndex = 0
                Else
                    ' Converts the 1-based number from the command line into the zero-based index
                    ' that CurrentQuestion and the command form's TaskIndex expect.
                    _currentTestContent.CurrentQuestionIndex -= 1
                End If
            End If

            ' "/L" is detected the same way as "/Q", upper case first. Here the next argument is
            ' taken as a file path rather than a number.
            index = -1
            If Main.CommandLineArgs.Contains("/L") = True Then
                index = Main.CommandLineArgs.IndexOf("/L")
            ElseIf Main.CommandLineArgs.Contains("/l") = True Then
                index = Main.CommandLineArgs.IndexOf("/l")
            End If
            If -1 < index Then
                ' The debug flag is set whenever the switch is present, even when no file name
                ' follows it.
                _isDebugReal = True
                Dim numberIndex As Integer = index + 1
                Dim fileName As String = String.Empty
                If Main.CommandLineArgs.Count > numberIndex Then
                    fileName = Main.CommandLineArgs(numberIndex)
                End If

                ' A blank name, or one starting with "/" (the next switch), is not taken as a
                ' path. _debugRealPath then keeps its earlier value.
                If String.IsNullOrWhiteSpace(fileName) = False AndAlso fileName.StartsWith("/") = False Then
                    _debugRealPath = New FileInfo(fileName)
                End If
            Else
                _isDebugReal = False
            End If
        End If

        ' Both calls return at once in practice mode. In real mode they build a fresh 100 ms timer
        ' and stopwatch and start them.
        Me.ResetTimer()
        Me.StartTimer()

        ' A False result means the Office manager factory was not ready. Exceptions from
        ' StartQuestion are rethrown to this method's caller rather than turned into TestAborted.
        If Me.StartQuestion(True) = False Then
            RaiseEvent TestAborted(_currentTestContent)
        End If

    End Sub

    ''' <summary>
    ''' hasResetTimer matters only in real mode. Reset passes False so the time already used is
    ''' kept, and first starts and retries pass True.
    ''' </summary>
    Private Function StartQuestion(ByVal hasResetTimer As Boolean) As Boolean

        ' Returns before the progress thread is started, so there is no progress form to close on
        ' this path.
        If OfficeManagerFactory.IsReady = False Then
            Return False
        End If

        '試験の準備を行っています...
        Dim showProgressThread As New Threading.Thread(AddressOf ShowProgress)
        _progressText = "試験の準備を行っています..."
        _isProgresVisible = True
        showProgressThread.Start()

        Try
            Try
                ' Emptying the work folder is best effort. A failure is only logged, and setup
                ' continues.
                FileUtility.RemoveAllInWork()
            Catch ex As Exception
                LogUtility.WriteException(ex, TraceEventType.Error, String.Empty)
            End Try

            ''バックアップファイルを残しておくと、リセットした際にバックアップファイルが残ってしまう。
            ''可能性があるので、バックアップファイルを表示した等に削除しておく
            FileUtility.BackupOfficeUiSettings()
            ' Backing up and then deleting the backup at once leaves no backup file behind that a
            ' later reset could pick up.
            FileUtility.DeleteBackupOfficeUiSettings()

            ' IIf evaluates both branches, and only practice mode logs a 1-based question number.
            ' Real mode logs an empty string because one file holds every question.
            LogUtility.WriteEntry(System.Reflection.MethodBase.GetCurrentMethod(), String.Format("TestMode:{0} TestName:{1} QuestionNumber:{2}", _currentTestContent.TestMode.ToString(), _currentTestContent.TestRow.Name, IIf(_currentTestContent.TestMode = TestMode.Practice, _currentTestContent.CurrentQuestionIndex + 1, String.Empty)), TraceEventType.Information)

            Dim questionFile As FileInfo
            Select Case _currentTestContent.TestMode
                Case TestMode.Practice
                    ' Practice mode prepares one question at a time. CurrentQuestion is resolved
                    ' from CurrentQuestionIndex, which the /Q switch may have set.
                    Dim question = _currentTestContent.CurrentQuestion

                    ' The returned path is the copy in My Documents. Office opens that copy, and
                    ' HideWindows later saves back to it.
                    questionFile = InitializeFiles_PracticeMode(question)
                    Me._currentQuestion = question
                    _currentTestContent.CurrentQuestionFile = questionFile

                    ' Windows must be opened before the startup workers run, because those workers
                    ' are created with _currentOfficeManager, which InitializeWindows assigns.
                    InitializeWindows(question, questionFile)
                    InitializeStartup_PracticeMode(question)

                    ' The command bar shows a 1-based position, so zero-based index 2 of 5
                    ' questions appears as task 3 of 5.
                    _command.TaskIndex = _currentTestContent.CurrentQuestionIndex + 1
                    _command.TaskCount = _currentTestContent.Questions.Count
                    _command.TestContent = _currentTestContent
                Case TestMode.Real
                    ' Real mode copies one test file that holds every question, and runs the
                    ' settings workers for all questions before Office opens.
                    questionFile = InitializeFiles_RealMode(_currentTestContent.Questions)
                    _currentTestContent.CurrentQuestionFile = questionFile

                    ' The first question stands for the whole test when the Office manager is
                    ' chosen and the file is opened.
                    InitializeWindows(_currentTestContent.Questions(0), questionFile)
                    InitializeStartup_RealMode(_currentTestContent.Questions)

                    ' The command bar shows a single task in real mode, because all questions are
                    ' answered in one document.
                    _command.TaskIndex = 1
                    _command.TaskCount = 1
                    _command.TestContent = _currentTestContent

                    ' Clock handling repeats here for real mode, so a retry with hasResetTimer
                    ' True starts again from zero. A reset keeps the elapsed time and only
                    ' resumes.
                    If hasResetTimer Then Me.ResetTimer()
                    Me.StartTimer()
            End Select

            ' Brings the command bar to the front last, after Office and the other windows have
            ' been shown and activated.
            _command.ShowFront()

            Return True
        Catch ex As Exception
            ' Logs and reports the error, then closes any Office instance already started so it
            ' does not stay open, and rethrows the exception to the caller.
            LogUtility.WriteException(ex, TraceEventType.Critical, "StartQuestion")
            MessageBox.Show(My.Resources.ErrorExceptionMessage, AssemblyUtility.GetResourceText(ResourceNames.MenuForm_Text), MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification)

            If Me._currentOfficeManager IsNot Nothing Then
                Me._currentOfficeManager.Quit()
            End If
            Throw
        Finally
            '試験の準備を行っています...ダイアログを閉じる
            _isProgresVisible = False
        End Try
    End Function

    ''' <summary>
    ''' Runs on the thread started by StartQuestion or by the marking handler. The form is created,
    ''' pumped with DoEvents every 100 ms and disposed on that same thread until _isProgresVisible
    ''' turns False.
    ''' </summary>
    Private Sub ShowProgress()
        Using proressForm As New ProgressForm()
            ' The label is set once, so changing _progressText after the thread has started does
            ' not update the visible text.
            proressForm.ProgressLabel.Text = _progressText
            proressForm.Show()
            proressForm.BringToFront()
            While _isProgresVisible = True
                Threading.Thread.Sleep(100)
                Application.DoEvents()
            End While
            proressForm.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Does nothing while an Office modal dialog is open, because saving or quitting Office could
    ''' fail then. The user is told to close the dialog first.
    ''' </summary>
    Private Sub AbortTest()
        If CheckOfficeApplicationDialog(False) = False Then
            Exit Sub
        End If

        ' HideWindows saves the document and quits Office before the settings are restored.
        ' CompleteQuit then finishes shutting Office down.
        HideWindows()
        _currentOfficeManager.CompleteQuit()

        ' Practice mode restores only the current question's settings. Real mode restores every
        ' question of the test row and then the one-time worker, matching
        ' InitializeFiles_RealMode.
        If _currentTestContent.TestMode = TestMode.Practice Then
            FinalizeSettings(_currentTestContent.CurrentQuestion)
        Else
            ' Uses every question row of the test, which can differ from the Questions list that
            ' InitializeFiles_RealMode was given.
            For Each question In _currentTestContent.TestRow.GetQuestionRows()
                FinalizeSettings(question)
            Next
            FinalizeSettingsOnce()
        End If

        ' Puts back the Office UI settings that StartQuestion backed up, so the user's own Office
        ' setup returns after the exam.
        FileUtility.RestoreOfficeUiSettings()

        ' The work copy of the question file is deleted on abort, because no result is kept for an
        ' aborted test.
        If _currentTestContent.CurrentQuestionFile IsNot Nothing AndAlso _currentTestContent.CurrentQuestionFile.Exists Then
            _currentTestContent.CurrentQuestionFile.Delete()
        End If

        Me.RemoveResourceFilesFromMyDocument()

        RaiseEvent TestAborted(_currentTestContent)
    End Sub

    ''' <summary>
    ''' 制限時間の到達
    ''' </summary>
    Private Sub ArriveTimeLimit()
        ' The command bar is disabled so that no clicks arrive while the limit messages are shown.
        ' The Finally block enables it again even if marking throws.
        Try
            Me._command.Enabled = False
            ' Stopping the timer first keeps the Tick handler from calling this method again while
            ' the message boxes pump messages.
            Me.StopTimer()

            ' 規定時間のメッセージボックスはアプリケーション共通のメッセージボックスを表示する。
            Dim OfficeDialogTick As Integer
            ' When a dialog is open, CheckOfficeApplicationDialog has already shown the time-limit
            ' notice. This loop then polls every 100 ms until the dialog is closed.
            If (CheckOfficeApplicationDialog(True) = False) Then
                OfficeDialogTick = 0
                While (_currentOfficeManager.HasModalWindow() = True)
                    System.Threading.Thread.Sleep(100)
                    OfficeDialogTick += 100
                    ' The counter grows by 100 each pass, so a reminder appears after 600 passes
                    ' (60000 ms counted). The counter then starts again from zero.
                    If (OfficeDialogTick Mod 60000 = 0) Then
                        MessageBox.Show(AssemblyUtility.GetMessageText(MessageTypes.MessageOfficeDialogIsOpen), AssemblyUtility.GetApplicationName(Nothing), MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification)
                        OfficeDialogTick = 0
                    End If
                    Application.DoEvents()
                End While
                MessageBox.Show(AssemblyUtility.GetMessageText(MessageTypes.MessageArrivedAtTimeLimitWithDialogClose), AssemblyUtility.GetApplicationName(Nothing), MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification)
            Else
                MessageBox.Show(AssemblyUtility.GetMessageText(MessageTypes.MessageArrivedAtTimeLimit), AssemblyUtility.GetApplicationName(Nothing), MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification)
            End If

            ' Calls the mark handler directly, so the work is scored as if the user had clicked
            ' Mark. With the dialog closed, its own dialog check passes.
            Me._command_MarkResultClicked(Nothing, Nothing)

            ' Raised after marking, which has already raised TestFinished or
            ' TestFinished(Nothing), so listeners receive both events.
            RaiseEvent TestTimeLimitArrived(_currentTestContent)
        Finally
            Me._command.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' 練習モード用の初期化
    ''' </summary>
    Private Function InitializeFiles_PracticeMode(ByVal question As MosDataSet.QuestionRow) As FileInfo
        ' A one-item list is used because the HTML writers take lists. The same single question
        ' drives both the instructions and the answer-method pages.
        Dim questions As New List(Of MosDataSet.QuestionRow)
        questions.Add(question)
        OutputInstunctionsHtmlPractice(questions)
        OutputAnswerMethodHtml(questions)

        ' 問題ファイルの複製
        Dim questionFile = FileUtility.GetQuestionFileInfo(question)
        ' The returned FileInfo points to the copy in My Documents, so the original question file
        ' is left unchanged.
        questionFile = FileUtility.CopyToMyDocument(questionFile)

        ' Resources are extracted before the settings workers run, so any worker that needs those
        ' files finds them already in place.
        InitializeResourceFiles(question)
        InitializeSettings(question)

        Return questionFile
    End Function

    ''' <summary>
    ''' 本番モード用の初期化
    ''' </summary>
    Private Function InitializeFiles_RealMode(ByVal questions As List(Of MosDataSet.QuestionRow)) As FileInfo
        ' With no questions there is nothing to copy, so Nothing is returned.
        If (questions Is Nothing) OrElse (questions.Count = 0) Then
            Return Nothing
        End If

        ' The test is taken from the first question, and every question passed in is expected to
        ' belong to that test.
        Dim test = questions(0).TestRow
        OutputInstunctionsHtmlReal(test.TestId)

        ' 問題ファイルの複製
        Dim testFile = FileUtility.GetTestFileInfo(test)
        testFile = FileUtility.CopyToMyDocument(testFile)

        ' The one-time worker runs before the per-question workers. Teardown runs the reverse way:
        ' per-question workers first, then FinalizeSettingsOnce.
        InitializeSettingsOnce()
        For Each question In questions
            InitializeResourceFiles(question)
            InitializeSettings(question)
        Next

        Return testFile
    End Function

    ''' <summary>
    ''' 【本番モード】事前イベント
    ''' </summary>
    Private Sub InitializeStartup_RealMode(ByVal questions As List(Of MosDataSet.QuestionRow))
        Dim names As New List(Of String)
        For Each question In questions
            Dim workerName = GetStartupWorkerName(question)
            Dim worker = AssemblyUtility.GetStartupWorker(workerName, _currentOfficeManager)
            If worker Is Nothing Then
            Else

            End If
        Next
    End Sub

    ''' <summary>
    ''' 【練習モード】事前イベント
    ''' </summary>
    Private Sub InitializeStartup_PracticeMode(ByVal question As MosDataSet.QuestionRow)
        ' The shared "StartupWorkerAll" worker runs first for every practice question. The
        ' question's own worker follows, and either one may be missing.
        Dim allWorker = AssemblyUtility.GetStartupWorker("StartupWorkerAll", _currentOfficeManager)
        If allWorker IsNot Nothing Then allWorker.InitializeStartup()
        Dim workerName = GetStartupWorkerName(question)
        Dim worker = AssemblyUtility.GetStartupWorker(workerName, _currentOfficeManager)
        If worker Is Nothing Then Exit Sub
        worker.InitializeStartup()
    End Sub

    Private Function HasResourceFiles(ByVal question As MosDataSet.QuestionRow) As Boolean
        Dim resourceFileInfo As FileInfo = FileUtility.GetResourceFileInfo(question)
        Return resourceFileInfo.Exists
    End Function

    ''' <summary>
    ''' リソースファイルが存在する場合に、対象問題の使用するリソースファイルのみをマイドキュメント直下に配置します。
    ''' </summary>
    ''' <param name="question">対象問題</param>
    <DebuggerStepThrough()>
    Private Sub InitializeResourceFiles(ByVal question As MosDataSet.QuestionRow)
        ' リソースファイルが有ればマイドキュメントのTest_Resourceフォルダにコピー
        Dim resourceFileInfo As FileInfo = FileUtility.GetResourceFileInfo(question)

        ' Extraction throws when the target files already exist, and that exception is swallowed.
        ' Afterwards every file now in ResourcePath, from this or an earlier extraction, is copied
        ' to My Documents.
        If resourceFileInfo.Exists Then
            Using z As Compression.ZipArchive = Compression.ZipFile.OpenRead(resourceFileInfo.FullName)
                Try
                    Compression.ZipFile.ExtractToDirectory(resourceFileInfo.FullName, FileUtility.ResourcePath.FullName)
                Catch ex As Exception
                End Try
            End Using

            For Each file As FileInfo In FileUtility.ResourcePath.GetFiles
                FileUtility.CopyToMyDocument(file)
            Next
        End If

    End Sub

    ''' <summary>
    ''' 全模試　環境整備
    ''' </summary>
    Private Sub InitializeSettings(ByVal question As MosDataSet.QuestionRow)
        ' Runs three optional workers from general to specific: the shared "SettingsWorkerAll",
        ' the test-level worker, then the question-level worker. In real mode the first two run
        ' once for each question.
        Dim allWorkerName = GetSettingsWorkerAllName()
        Dim allWorker As AbstractSettingsWorker = AssemblyUtility.GetSettingsWorker(allWorkerName)
        If allWorker IsNot Nothing Then
            allWorker.InitializeSettings()
        End If

        Dim testWorkerName = GetSettingsWorkerName(question.TestRow)
        Dim testWorker As AbstractSettingsWorker = AssemblyUtility.GetSettingsWorker(testWorkerName)
        If testWorker IsNot Nothing Then
            testWorker.InitializeSettings()
        End If

        Dim workerName = GetSettingsWorkerName(question)
        Dim worker As AbstractSettingsWorker = AssemblyUtility.GetSettingsWorker(workerName)
        If worker IsNot Nothing Then
            worker.InitializeSettings()
        End If
    End Sub

    Private Sub InitializeSettingsOnce()
        Dim onceWorkerName = GetSettingsWorkerOnceName()
        Dim onceWorker As AbstractSettingsWorker = AssemblyUtility.GetSettingsWorker(onceWorkerName)
        If onceWorker IsNot Nothing Then
            onceWorker.InitializeSettings()
        End If
    End Sub

    ''' <summary>
    ''' 全模試　原状回復
    ''' </summary>
    Private Sub FinalizeSettings(ByVal question As MosDataSet.QuestionRow)
        ' Teardown order is question-level first, then the shared worker, then the test-level
        ' worker. The order differs from InitializeSettings, so check that before changing any
        ' worker.
        Dim workerName = GetSettingsWorkerName(question)
        Dim worker As AbstractSettingsWorker = AssemblyUtility.GetSettingsWorker(workerName)
        If worker IsNot Nothing Then
            worker.FinalizeSettings()
        End If

        Dim allWorkerName = GetSettingsWorkerAllName()
        Dim allWorker As AbstractSettingsWorker = AssemblyUtility.GetSettingsWorker(allWorkerName)
        If allWorker IsNot Nothing Then
            allWorker.FinalizeSettings()
        End If

        Dim testWorkerName = GetSettingsWorkerName(question.TestRow)
        Dim testWorker As AbstractSettingsWorker = AssemblyUtility.GetSettingsWorker(testWorkerName)
        If testWorker IsNot Nothing Then
            testWorker.FinalizeSettings()
        End If

    End Sub

    Private Sub FinalizeSettingsOnce()
        Dim onceWorkerName = GetSettingsWorkerOnceName()
        Dim onceWorker As AbstractSettingsWorker = AssemblyUtility.GetSettingsWorker(onceWorkerName)
        If onceWorker IsNot Nothing Then
            onceWorker.FinalizeSettings()
        End If
    End Sub

    ''' <summary>
    ''' SettingsWorkerの名前を取得する
    ''' </summary>
    ''' <returns></returns>
    Private Function GetSettingsWorkerAllName() As String
        Dim workerName As String = "SettingsWorkerAll"
        Return workerName
    End Function

    ''' <summary>
    ''' SettingsWorkerの名前を取得する
    ''' </summary>
    ''' <returns></returns>
    Private Function GetSettingsWorkerOnceName() As String
        Dim workerName As String = "SettingsWorkerOnce"
        Return workerName
    End Function

    ''' <summary>
    ''' SettingsWorkerの名前を取得する
    ''' </summary>
    ''' <returns></returns>
    Private Function GetSettingsWorkerName(ByVal testRow As MosDataSet.TestRow) As String
        ' The name is built from the test row's Sort value, so Sort 3 gives "SettingsWorker3".
        Dim testNumber As Integer = testRow.Sort
        Dim workerName As String = String.Format("SettingsWorker{0}", testNumber.ToString)
        Return workerName
    End Function

    ''' <summary>
    ''' SettingsWorkerの名前を取得する
    ''' </summary>
    ''' <returns></returns>
    Private Function GetSettingsWorkerName(ByVal questionRow As MosDataSet.QuestionRow) As String
        Dim testNumber As Integer = questionRow.TestRow.Sort
        Dim questionNumber As Integer = questionRow.Number
        ' The "00" format pads the question number to two digits. Sort 3 with Number 5 gives
        ' "SettingsWorker3_05", and Number 12 gives "SettingsWorker3_12".
        Dim workerName As String = String.Format("SettingsWorker{0}_{1}", testNumber.ToString, questionNumber.ToString("00"))
        Return workerName
    End Function

    ''' <summary>
    ''' 指定された問題の事前イベントWorkerの名前を取得する
    ''' </summary>
    Private Function GetStartupWorkerName(ByVal questionRow As MosDataSet.QuestionRow) As String
        Dim testNumber As Integer = questionRow.TestRow.Sort
        Dim questionNumber As Integer = questionRow.Number
        ' Uses the same pattern as the question-level settings worker, so Sort 3 with Number 5
        ' gives "StartupWorker3_05".
        Dim workerName As String = String.Format("StartupWorker{0}_{1}", testNumber.ToString, questionNumber.ToString("00"))
        Return workerName
    End Function

    ''' <summary>
    ''' The sample result images are copied into Work\ResultImages, overwriting files already there,
    ''' before the real-mode instructions HTML is written. A failed copy is only logged.
    ''' </summary>
    Private Sub OutputInstunctionsHtmlReal(ByVal testId As Integer)
        Try
            My.Computer.FileSystem.CopyDirectory(FileUtility.ResultImagesPath.FullName, Path.Combine(FileUtility.WorkPath.FullName, "ResultImages"), True)
        Catch ex As Exception
            LogUtility.WriteException(ex, TraceEventType.Error, String.Empty)
        End Try

        InstructionUtility.OutputHtmlReal(Me.DataSource, testId)
    End Sub

    ''' <summary>
    ''' Same image copy as the real-mode version, but the HTML is written for the given questions
    ''' rather than for a whole test id.
    ''' </summary>
    Private Sub OutputInstunctionsHtmlPractice(ByVal questions As List(Of MosDataSet.QuestionRow))
        Try
            My.Computer.FileSystem.CopyDirectory(FileUtility.ResultImagesPath.FullName, Path.Combine(FileUtility.WorkPath.FullName, "ResultImages"), True)
        Catch ex As Exception
            LogUtility.WriteException(ex, TraceEventType.Error, String.Empty)
        End Try

        InstructionUtility.OutputHtmlPractice(Me.DataSource, questions)
    End Sub


    ''' <summary>
    ''' Wraps a single question in a list so that callers with one question can use the list
    ''' overload.
    ''' </summary>
    Friend Sub OutputAnswerMethodHtml(ByVal question As MosDataSet.QuestionRow)
        Dim questions As New List(Of MosDataSet.QuestionRow)
        questions.Add(question)
        OutputAnswerMethodHtml(questions)
    End Sub

    ''' <summary>
    ''' 操作手順載書を作成する
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub OutputAnswerMethodHtml(ByVal questions As List(Of MosDataSet.QuestionRow))
        ' Builds a dataset of the answers, turns it into XML text, and transforms it with
        ' AnswerMethod.xslt into the answer-method page, written as UTF-8. The Using block
        ' disposes the dataset afterwards.
        Using answerSet = DataSetUtility.NewAnswerDataSet(Me.DataSource, questions)
            ' データのXMLを読み込む
            Dim xpathDoc As New XPathDocument(XmlReader.Create(New StringReader(answerSet.GetXml)))

            ' XSLスタイルシートの読み込み
            Dim xslPath As FileInfo = FileUtility.GetSourceFileInfo("AnswerMethod.xslt")
            Dim xslt As XslCompiledTransform = New XslCompiledTransform
            xslt.Load(xslPath.FullName)

            ' XSL変換したHTMLを出力する
            Dim outputHtmlPath As FileInfo = FileUtility.GetAnswerMethodFileInfo()
            Using xmlWriter = New XmlTextWriter(outputHtmlPath.FullName, System.Text.Encoding.UTF8)
                xslt.Transform(xpathDoc, xmlWriter)
                xmlWriter.Close()
            End Using
        End Using
        GC.Collect()

    End Sub

    ''' <summary>
    ''' リソースファイル＆フォルダを削除
    ''' </summary>
    Private Sub RemoveResourceFilesFromMyDocument()
        ' Deletes from My Documents each file with the same name as one in ResourcePath. The
        ' document Office currently has open is skipped, so it is not removed from under Office.
        For Each file As FileInfo In FileUtility.ResourcePath.GetFiles
            Try
                ' TargetFile can be Nothing, for example when a blank document was opened, and
                ' then no file is skipped.
                If _currentOfficeManager.TargetFile IsNot Nothing AndAlso FileUtility.ResourceFileInDocument(file).FullName.Equals(_currentOfficeManager.TargetFile.FullName) Then
                    Continue For
                End If
                FileUtility.SameNameFileRemoveFromMyDocument(file)
            Catch ex As Exception
                ' On a failure, such as a locked file, Cancel stops the cleanup. Retry moves on to
                ' the next file and does not repeat the one that failed.
                If MessageBox.Show(AssemblyUtility.GetMessageText(MessageTypes.MessageTestFileUsed), AssemblyUtility.GetResourceText(ResourceNames.MenuForm_Text), MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1) = System.Windows.Forms.DialogResult.Cancel Then
                    Exit Sub
                End If
            End Try
        Next

    End Sub

    ''' <summary>
    ''' Practice mode has no clock. In real mode the old timer is disposed, and assigning the
    ''' WithEvents field hooks Tick up to the new one.
    ''' </summary>
    Friend Sub ResetTimer()
        If _currentTestContent.TestMode = TestMode.Practice Then Exit Sub

        If _realModeTimer IsNot Nothing Then _realModeTimer.Dispose()
        _realModeTimer = New Timer()
        _realModeTimer.Interval = 100

        ' The new stopwatch is not running. StartTimer starts it, and it reads zero until then.
        _realModeStopwatch = New Stopwatch()
    End Sub

    ''' <summary>
    ''' Pausing stops both the timer and the stopwatch, so paused time is left out of the remaining
    ''' time and out of RequiredTime.
    ''' </summary>
    Friend Sub StopTimer()
        If _currentTestContent.TestMode = TestMode.Practice Then Exit Sub

        If _realModeTimer IsNot Nothing Then _realModeTimer.Stop()
        If _realModeStopwatch IsNot Nothing Then _realModeStopwatch.Stop()
    End Sub

    Friend Sub StartTimer()
        If _currentTestContent.TestMode = TestMode.Practice Then Exit Sub

        If _realModeTimer IsNot Nothing Then _realModeTimer.Start()
        If _realModeStopwatch IsNot Nothing Then _realModeStopwatch.Start()
    End Sub

    ''' <summary>
    ''' The hidden owner form for the command, instructions and result-image forms. It is kept out
    ''' of the taskbar and given a tool-window border.
    ''' </summary>
    Private Function NewDummyMainForm() As Form
        '自身の可視状態が原因で子の表示状態がおかしくなるので
        Dim dummyForm As New Form
        dummyForm.ShowInTaskbar = False
        dummyForm.FormBorderStyle = FormBorderStyle.FixedToolWindow
        Return dummyForm
    End Function

    ''' <summary>
    ''' Always returns True. It stops the clock, saves the Office document, quits Office, then
    ''' closes and disposes the owner and both child forms, so ShowWindows has to rebuild them.
    ''' </summary>
    Private Function HideWindows() As Boolean
        Me.StopTimer()

        ' No question file means Office opened a new blank document, so the path comes from
        ' SaveWithOutFile. If nothing was saved, the test row's RealModeFileName is used.
        If _currentTestContent.CurrentQuestionFile Is Nothing Then
            Dim savedDocuments = _currentOfficeManager.SaveWithOutFile()
            If savedDocuments IsNot Nothing AndAlso 0 < savedDocuments.Count Then
                _currentTestContent.CurrentQuestionFile = savedDocuments(0)
            Else
                _currentTestContent.CurrentQuestionFile = New FileInfo(_currentTestContent.TestRow.RealModeFileName)
            End If
        Else
            ' Saves back to the same work copy that was opened, so the marking code reads the
            ' user's latest state.
            _currentOfficeManager.Save(_currentTestContent.CurrentQuestionFile.FullName)
        End If
        _currentOfficeManager.Quit()

        ' The DoEvents calls between steps let each hide or close finish its window messages
        ' before the next window is touched.
        Application.DoEvents()
        AnswerForm.Instance.Hide()
        ResultImageFormManager.Instance.CloseAll()
        Application.DoEvents()
        _dummyMainForm.Close()
        _dummyMainForm.Dispose()
        Application.DoEvents()
        _instructions.Hide()
        Application.DoEvents()
        ' The owned forms go with their owner (Mono destroys their windows but not the forms), so ShowWindows makes new ones.
        _command.Dispose()
        _instructions.Dispose()

        Return True
    End Function

    Private Sub InitializeWindows(ByVal question As MosDataSet.QuestionRow, ByVal questionFile As FileInfo)
        Dim office As AbstractOfficeManager
        ' With no existing file the manager is chosen by the course extension, for example
        ' ".xlsx", and not by a file name.
        If questionFile Is Nothing OrElse questionFile.Exists = False Then
            office = OfficeManagerFactory.GetManagerByFileExtension(AssemblyUtility.GetCourseApplicationExtension())
        Else
            office = OfficeManagerFactory.GetManagerByFileName(questionFile.Name)
        End If

        ' True only before any manager has been assigned. After that the field is never set back
        ' to Nothing, so the slide-show handlers are added on the first call only.
        Dim isNeedOpen As Boolean = _currentOfficeManager Is Nothing

        _currentOfficeManager = office
        If isNeedOpen AndAlso TypeOf office Is PowerPoint15Manager Then
            Dim pptManager = DirectCast(office, PowerPoint15Manager)
            AddHandler pptManager.SlideShowBegin, AddressOf OfficeManager_SlideShowBegin
            AddHandler pptManager.SlideShowEnd, AddressOf OfficeManager_SlideShowEnd
        End If

        ' In real-mode Access debug runs the /L file is opened, or the last answer file when no
        ' path was given, instead of the test copy.
        If TypeOf office Is Access15Manager AndAlso _currentTestContent.TestMode = TestMode.Real AndAlso TestManager.Instance.IsDebugReal Then
            If TestManager.Instance.DebugRealPath Is Nothing Then
                _currentOfficeManager.Open(FileUtility.GetLastAnswerFileInfo(question).FullName, False)
            Else
                _currentOfficeManager.Open(DebugRealPath.FullName, False)
            End If
        ElseIf questionFile Is Nothing OrElse questionFile.Exists = False Then
            ' Opens a new document when there is no file to open.
            _currentOfficeManager.OpenWithOutFile()
        Else
            _currentOfficeManager.Open(questionFile.FullName, False)
        End If

        ' Tiling comes after the document is open, because it sizes and shows Office's own window.
        TileWindows()
        _instructions.NavigationUrl = FileUtility.GetInstructionsFileInfo.FullName
    End Sub

    Private Sub TileWindows()
        _isTiling = True
        Try

            ' Office gets the top 70% of the working area. For a height of 1040, Ceiling(728.0)
            ' gives 728 pixels.
            Dim screenBounds = My.Computer.Screen.WorkingArea
            Dim officeSize As New Size(screenBounds.Width, CInt(Math.Ceiling(screenBounds.Height * 0.7)))

            '縦画面対応（修正）後、Office最大化と復元を繰り返すと最大化もとの大きさよりも大きくなるため通常化してからサイズを設定
            _currentOfficeManager.WindowState = FormWindowState.Normal
            Dim relativeOfficeLocation As New Point(0, 0)
            relativeOfficeLocation.Offset(screenBounds.Location)
            ' Pixels become twips and then points, since twips × 72 / 1440 is the same as dividing
            ' by 20. At 96 DPI, 1920 pixels become 28800 twips and then 1440 points.
            _currentOfficeManager.Left = Support.PixelsToTwipsX(relativeOfficeLocation.X) * 72 / 1440
            _currentOfficeManager.Top = Support.PixelsToTwipsX(relativeOfficeLocation.Y) * 72 / 1440
            _currentOfficeManager.Width = Support.PixelsToTwipsX(screenBounds.Width) * 72 / 1440
            _currentOfficeManager.Height = Math.Ceiling(Support.PixelsToTwipsY(screenBounds.Height * 0.7) * 72 / 1440)
            If TypeOf _currentOfficeManager Is Excel15Manager Then
                'Office2013Excelの場合は、Office下枠とCommandFormが重なってしまうので
                'Excelのサイズを１ピクセル大きくする
                _currentOfficeManager.Height += 1
                'Office2013Excelの場合はNameBoxサイズ縮小のプロパティをさわると残りのタイミングで縦幅が１ピクセル変わるので
                'Excelの幅を2ピクセル拡張してピタリと
                _currentOfficeManager.Width += 2
            End If

            ' Office is shown before the forms, so that ShowWindows and the later activation place
            ' the command bar above it.
            _currentOfficeManager.Visible = True
            Application.DoEvents()

            Dim currentTestMode As TestMode = _currentTestContent.TestMode
            Dim isNeedResultImageForm As Boolean = currentTestMode = TestMode.Real
            ' Rebuilds and shows the forms that HideWindows disposed. The result-image forms are
            ' needed only in real mode.
            ShowWindows(isNeedResultImageForm, True)

            ' Layout example for a 1920×1040 working area: command top = 1040 − 728 − 42 + 1 =
            ' 271, so the instructions form is 271 pixels tall.
            Dim commandSize As New Size(screenBounds.Width, CommandFormHeight)
            Dim commandTop As Integer = screenBounds.Height - officeSize.Height - commandSize.Height + 1
            Dim instructionSize As New Size(screenBounds.Width, commandTop)
            '↓タスクバー分オフセット
            Dim commandRelativeLocation As New Point(0, officeSize.Height + instructionSize.Height - 1)
            commandRelativeLocation.Offset(screenBounds.Location)
            ' The instructions start at y = 727, one pixel inside the bottom edge of Office, which
            ' ends at 728.
            Dim instructionRelativeLocation As New Point(0, officeSize.Height - 1)
            instructionRelativeLocation.Offset(screenBounds.Location)
            ' The sample images take the right half beside the instructions.
            If isNeedResultImageForm Then instructionSize.Width \= 2
            ' The result images start at the x position given by the halved width, for example 960
            ' when the width is 1920.
            Dim resultImageRelativeLocation As New Point(instructionSize.Width, officeSize.Height - 1)
            resultImageRelativeLocation.Offset(screenBounds.Location)


            Dim Os = NtDllAPIUtility.GetOsVersionByRtlGetVersion()
            ' On a major version of 10 the instructions form is moved 9 pixels left and made 16
            ' pixels wider and 8 taller. This happens after the image location is computed, which
            ' is not adjusted.
            If Os.Major = 10 Then
                instructionRelativeLocation.Offset(-9, 0)
                instructionSize.Width += 16
                instructionSize.Height += 8
            End If

            _instructions.Location = instructionRelativeLocation
            _instructions.Size = instructionSize
            ' Maximizing the instructions form fills the working area less the command height, so
            ' the command bar stays uncovered.
            Dim maximizedBounds As Rectangle = screenBounds
            maximizedBounds.Height -= commandSize.Height
            _instructions.SetMaximizedBounds(maximizedBounds)
            ' The image forms are placed beside the instructions using the already adjusted
            ' instruction size, one image file list for each test.
            If isNeedResultImageForm Then
                Dim testRow = _currentTestContent.CurrentQuestion.TestRow
                Dim imageFiles As List(Of IO.FileInfo) = FileUtility.GetResultImageFiles(testRow)
                ResultImageFormManager.Instance.OpenAll(imageFiles, resultImageRelativeLocation, instructionSize)
            End If

            _command.CourseName = AssemblyUtility.GetCourseName()
            _command.TestMode = currentTestMode
            _command.Location = commandRelativeLocation
            _command.Size = commandSize
            ' Ends the layout suspension that ShowWindows started because hasSuspend was True,
            ' after all positions and sizes have been set.
            _instructions.ResumeLayout()
            _command.ResumeLayout()
            ' Office is activated first, then the Finally block puts the command bar in front, so
            ' focus is in the document while the command bar stays visible.
            _currentOfficeManager.Activate()

        Finally
            ' Runs even if tiling fails partway, so the command bar is still shown and _isTiling
            ' is reset.
            If _command IsNot Nothing Then
                _command.ShowFront()
                _command.Activate()
            End If
            _isTiling = False
        End Try
    End Sub

    ''' <summary>
    ''' The forms are shown with _dummyMainForm as their owner. If the owner was closed by
    ''' HideWindows, a new one is created first.
    ''' </summary>
    Private Sub ShowWindows(ByVal isNeedResultImageForm As Boolean, Optional ByVal hasSuspend As Boolean = False)
        ' _dummyMainForm(メインフォームのダミー)がない場合はメインフォームが作成されていない場合は生成する
        If _dummyMainForm Is Nothing OrElse _dummyMainForm.IsDisposed = True Then
            _dummyMainForm = NewDummyMainForm()
        End If
        ' The result-image forms share the same owner as the command and instructions forms.
        If isNeedResultImageForm Then ResultImageFormManager.Instance.ParentForm = _dummyMainForm

        ' Officeのモーダルダイアログ上に表示するために_dummyMainFormを親としてコマンドフォームを表示する
        If _command.CanFocus = False Then
            If _command Is Nothing OrElse _command.IsDisposed Then
                _command = New CommandForm()
            End If
            ' hasSuspend is True only when TileWindows calls this. TileWindows resumes the layout
            ' after it has set positions and sizes.
            If hasSuspend Then
                _command.SuspendLayout()
            End If
            _command.Show(_dummyMainForm)
        End If

        ' Officeのモーダルダイアログ上に表示するために_dummyMainFormを親として問題指示文フォームを表示する
        If _instructions.CanFocus = False Then
            If _instructions Is Nothing OrElse _instructions.IsDisposed Then
                _instructions = New InstructionsForm()
            End If
            If hasSuspend Then
                _instructions.SuspendLayout()
            End If
            _instructions.Show(_dummyMainForm)
        End If

        ' Both forms are set back to Normal, so a minimized or maximized state from before does
        ' not override the tiled bounds.
        _command.WindowState = FormWindowState.Normal
        _instructions.WindowState = FormWindowState.Normal

    End Sub


    ''' <summary>
    ''' When a PowerPoint slide show starts, the command and instructions windows are hidden with
    ''' ShowWindow code 0 (SW_HIDE). The slide show is then activated so it gets the screen.
    ''' </summary>
    Private Sub OfficeManager_SlideShowBegin(ByVal sender As Object, ByVal e As EventArgs)
        If TypeOf _currentOfficeManager Is PowerPoint15Manager Then
            Application.DoEvents()
            User32APIUtility.ShowWindow(_command.Handle, 0)
            User32APIUtility.ShowWindow(_instructions.Handle, 0)
            Application.DoEvents()

            Dim ppt As PowerPoint15Manager = DirectCast(_currentOfficeManager, PowerPoint15Manager)
            ppt.ActivateSlideShow()
        End If
    End Sub

    ''' <summary>
    ''' When the slide show ends, both windows are restored with code 9 (SW_RESTORE). The command
    ''' bar is made topmost without moving, resizing or activating it.
    ''' </summary>
    Private Sub OfficeManager_SlideShowEnd(ByVal sender As Object, ByVal e As EventArgs)
        If TypeOf _currentOfficeManager Is PowerPoint15Manager AndAlso _command IsNot Nothing Then
            Application.DoEvents()
            User32APIUtility.ShowWindow(_instructions.Handle, 9)
            User32APIUtility.ShowWindow(_command.Handle, 9)
            Application.DoEvents()
            User32APIUtility.SetWindowPos(_command.Handle, User32APIUtility.HWND_TOPMOST, 0, 0, 0, 0, User32APIUtility.SetWindowPosFlags.IgnoreResize Or User32APIUtility.SetWindowPosFlags.IgnoreMove Or User32APIUtility.SetWindowPosFlags.DoNotActivate)
            ' Sets the flag so that IdleAndCommandBringToFront repeats the topmost call one more
            ' time later.
            _isWaitingIdleAndCommandBringToFront = True
            Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' Does nothing unless the slide-show end set the flag and the command form still exists.
    ''' Otherwise it waits 200 ms, pumps messages, makes the command bar topmost once and clears the
    ''' flag.
    ''' </summary>
    Public Sub IdleAndCommandBringToFront()
        If _isWaitingIdleAndCommandBringToFront = False Then Return
        If _command Is Nothing OrElse _command.IsDisposed Then Return
        Threading.Thread.Sleep(200)
        Application.DoEvents()
        User32APIUtility.SetWindowPos(_command.Handle, User32APIUtility.HWND_TOPMOST, 0, 0, 0, 0, User32APIUtility.SetWindowPosFlags.IgnoreResize Or User32APIUtility.SetWindowPosFlags.IgnoreMove Or User32APIUtility.SetWindowPosFlags.DoNotActivate)
        _isWaitingIdleAndCommandBringToFront = False
    End Sub

    Private Sub _command_AbortTestClicked(ByVal sender As Object, ByVal e As EventArgs) Handles _command.AbortTestClicked
        AbortTest()
    End Sub

    ''' <summary>
    ''' Starts the current question again. The clock is stopped while windows close and settings are
    ''' undone, and StartQuestion(False) then resumes it without reset.
    ''' </summary>
    Private Sub _command_ResetClicked(ByVal sender As Object, ByVal e As EventArgs) Handles _command.ResetClicked
        If CheckOfficeApplicationDialog(False) = True Then
            Me.StopTimer()

            ' And evaluates both sides, so CompleteQuit always runs. HideWindows returns True, so
            ' the restart branch below is the one taken.
            If HideWindows() = False And _currentOfficeManager.CompleteQuit() = False Then
                Me.StartTimer()
            Else
                ' Real mode undoes the settings of every question row but not the one-time worker.
                ' StartQuestion then runs InitializeSettingsOnce again.
                If _currentTestContent.TestMode = TestMode.Practice Then
                    FinalizeSettings(_currentTestContent.CurrentQuestion)
                Else
                    For Each question In _currentTestContent.TestRow.GetQuestionRows()
                        FinalizeSettings(question)
                    Next
                End If

                If StartQuestion(False) = False Then
                    RaiseEvent TestAborted(_currentTestContent)
                End If
            End If
        End If
    End Sub

    Private Sub _command_TileClicked(ByVal sender As Object, ByVal e As EventArgs) Handles _command.TileClicked
        TileWindows()
    End Sub

    ''' <summary>
    ''' Pausing stops the clock and hides Office so the document cannot be changed. Resuming starts
    ''' the clock again and shows Office.
    ''' </summary>
    Private Sub _command_PauseTestClicked(ByVal sender As Object, ByVal e As CommandForm.PauseTestClickedEventArgs) Handles _command.PauseTestClicked
        If e.IsPause Then
            Me.StopTimer()
            _currentOfficeManager.Visible = False
        Else
            Me.StartTimer()
            _currentOfficeManager.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Scores the current work. Because ArriveTimeLimit calls this directly, it must not rely on
    ''' sender or e, which are Nothing then.
    ''' </summary>
    Private Sub _command_MarkResultClicked(ByVal sender As Object, ByVal e As EventArgs) Handles _command.MarkResultClicked
        If CheckOfficeApplicationDialog(False) = False Then
            Exit Sub
        End If

        ' The clock stops before the progress thread starts, so scoring time is not counted in
        ' RequiredTime.
        Me.StopTimer()

        ' 採点を行っています...
        Dim showProgressThread As New Threading.Thread(AddressOf ShowProgress)
        _progressText = "採点を行っています..."
        _isProgresVisible = True
        showProgressThread.Start()

        Try
            Dim markResultStopWatch As New Stopwatch
            markResultStopWatch.Start()

            ' Lets the Office manager prepare before the document is saved and Office quits in
            ' HideWindows.
            _currentOfficeManager.SetupBeforeVerifing()

            ' For Access the path of the database currently open is read from Office before
            ' HideWindows quits it, and becomes the file that is scored.
            If CourseApplication = CourseApplication.Access Then
                Dim DataAccess As Microsoft.Office.Interop.Access.Dao.Database = Nothing
                Try
                    DataAccess = CType(_currentOfficeManager, Access15Manager).Application.CurrentDb()
                    If (DataAccess Is Nothing) = False Then
                        Dim FileName As String = DataAccess.Name
                        _currentTestContent.CurrentQuestionFile = New FileInfo(FileName)
                    End If
                Finally
                    ' The DAO database object is released in Finally, even if reading its name
                    ' throws.
                    Access15Manager.ComObjectRelease(DataAccess)
                    DataAccess = Nothing
                End Try
            End If
            ' Saving and quitting Office has to happen before Verify, so the verifiers read the
            ' saved file and not one still locked by Office.
            Me.HideWindows()
            Debug.WriteLine("HideWindows:" & vbTab & markResultStopWatch.ElapsedMilliseconds.ToString)
            Me.RemoveResourceFilesFromMyDocument()
            Debug.WriteLine("RemoveResourceFilesFromMyDocument:" & vbTab & markResultStopWatch.ElapsedMilliseconds.ToString)

            Select Case _currentTestContent.TestMode
                Case TestMode.Practice
                    ' Uses the question saved in StartQuestion, not CurrentQuestion, in case the
                    ' index has changed since then.
                    Dim question = _currentQuestion
                    Dim testResults = Me.Verify(question)
                    Debug.WriteLine("Verify:" & vbTab & markResultStopWatch.ElapsedMilliseconds.ToString)

                    _currentOfficeManager.CompleteQuit()
                    Debug.WriteLine("CompleteQuit:" & vbTab & markResultStopWatch.ElapsedMilliseconds.ToString)

                    Me.RemoveResourceFilesFromMyDocument()
                    ' Removes the question work files before the settings are restored.
                    ' FinalizeSettings and RestoreOfficeUiSettings then run with Office fully
                    ' closed.
                    FileUtility.RemoveQuestionFiles(_currentTestContent)
                    Debug.WriteLine("RemoveQuestionFiles:" & vbTab & markResultStopWatch.ElapsedMilliseconds.ToString)

                    Me.FinalizeSettings(question)
                    Debug.WriteLine("FinalizeSettings:" & vbTab & markResultStopWatch.ElapsedMilliseconds.ToString)

                    FileUtility.RestoreOfficeUiSettings()
                    Debug.WriteLine("RestoreOfficeUiSettings:" & vbTab & markResultStopWatch.ElapsedMilliseconds.ToString)

                    ' Step2 採点を行っています... ダイアログのクローズ
                    _isProgresVisible = False

                    Dim navigate As NavigateOption
                    ' The result form is shown without blocking and pumped every 100 ms until
                    ' hidden. Its NavigateOption is read before the Using block disposes it.
                    Using markResultForm As New MarkResultForm()
                        markResultForm.TestResultRows = testResults
                        markResultForm.TestContent = _currentTestContent
                        ' When the content holds only one question, the index comes from its
                        ' Number, so Number 4 gives index 3. Otherwise the running index is used.
                        If _currentTestContent.Questions.Count = 1 Then
                            markResultForm.CurrentQuestionIndex = _currentQuestion.Number - 1
                        Else
                            markResultForm.CurrentQuestionIndex = _currentTestContent.CurrentQuestionIndex
                        End If
                        markResultForm.Show()
                        markResultForm.BringToFront()
                        User32APIUtility.SetForegroundWindow(markResultForm.Handle)
                        While markResultForm.Visible = True
                            Threading.Thread.Sleep(100)
                            Application.DoEvents()
                        End While
                        navigate = markResultForm.NavigateOption
                    End Using
                    Debug.WriteLine("navigate:" & vbTab & markResultStopWatch.ElapsedMilliseconds.ToString)

                    ' Retry starts the same index again. Next moves on, or raises TestFinished
                    ' after the last question. Any other choice exits the application.
                    Select Case navigate
                        Case NavigateOption.ToRetry
                            If Me.StartQuestion(True) = False Then
                                RaiseEvent TestAborted(_currentTestContent)
                            End If
                        Case NavigateOption.ToNext
                            If _currentTestContent.CurrentIsLastQuestion Then
                                RaiseEvent TestFinished(_currentTestContent)
                                Exit Sub
                            Else
                                _currentTestContent.CurrentQuestionIndex += 1
                                If Me.StartQuestion(True) = False Then
                                    RaiseEvent TestAborted(_currentTestContent)
                                End If
                            End If
                        Case Else
                            Try
                                ' 本来、通らないが、ＯＳによっては、ここで例外発生する。
                                Application.Exit()
                            Catch ex As Exception

                            End Try
                    End Select

                Case TestMode.Real
                    Dim testResults As New List(Of MosDataSet.TestResultDetailRow)

                    Dim number As Integer = 0
                    Try
                        ' Numbers run on across all questions. If question 1 gives 3 rows they are
                        ' numbered 1–3, and question 2's rows start at 4.
                        For Each question As MosDataSet.QuestionRow In _currentTestContent.TestRow.GetQuestionRows()
                            ' A question whose verification throws adds one failed row, so it
                            ' still counts in the denominator in SaveTestResult.
                            Try
                                For Each testResult As MosDataSet.TestResultDetailRow In Verify(question)
                                    number += 1
                                    testResult.Number = number
                                    testResults.Add(testResult)
                                Next
                            Catch ex As Exception
                                LogUtility.WriteException(ex, TraceEventType.Error, "Verify")
                                number += 1
                                Dim failedResult As MosDataSet.TestResultDetailRow = Me.DataSource.TestResultDetail.NewTestResultDetailRow
                                failedResult.Number = number
                                failedResult.QuestionRow = question
                                failedResult.IsSuccess = False
                                testResults.Add(failedResult)

                            End Try
                        Next
                    Finally
                        ' Office is quit in Finally so it is closed even if the loop throws
                        ' outside the per-question catch.
                        _currentOfficeManager.Quit()
                        _currentOfficeManager.CompleteQuit()
                    End Try

                    ' Results are saved before the work files and settings are cleaned up, so the
                    ' answer file still exists when it is read or copied.
                    Dim savedTestResult As MosDataSet.TestResultRow = Me.SaveTestResult(testResults)

                    Me.RemoveResourceFilesFromMyDocument()
                    ' WorkファイルをMy Documents フォルダに残さない。また、ロックを残さない
                    FileUtility.RemoveQuestionFiles(_currentTestContent)
                    For Each question As MosDataSet.QuestionRow In _currentTestContent.TestRow.GetQuestionRows()
                        Me.FinalizeSettings(question)
                    Next

                    Me.FinalizeSettingsOnce()

                    ' The new id is stored on the content, so TestFinished listeners can find the
                    ' saved result.
                    _currentTestContent.TestResultId = savedTestResult.TestResultId

                    FileUtility.RestoreOfficeUiSettings()

                    _isProgresVisible = False

                    RaiseEvent TestFinished(_currentTestContent)
            End Select
        Catch ex As Exception
            ' Any failure closes the progress form and raises TestFinished with Nothing, so
            ' listeners must handle a Nothing content.
            _isProgresVisible = False
            LogUtility.WriteException(ex, TraceEventType.Critical, "採点ボタン押下後処理中例外")
            RaiseEvent TestFinished(Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Brings the command bar back to the front once the command form reports that its movie has
    ''' played.
    ''' </summary>
    Private Sub _command_MoviePlayed(ByVal sender As Object, ByVal e As EventArgs) Handles _command.MoviePlayed
        Application.DoEvents()
        _command.ShowFront()
    End Sub

    ''' <summary>
    ''' A question counts as passed only if every one of its detail rows succeeded. The score is out
    ''' of 1000, for example 4 of 5 questions gives 800.
    ''' </summary>
    Private Function SaveTestResult(ByVal testResultRows As List(Of MosDataSet.TestResultDetailRow)) As MosDataSet.TestResultRow

        Dim successCount As Integer = 0
        ' Each question appears once here as a key. A question starts as True and becomes False
        ' after any failed row.
        Dim results As New Dictionary(Of MosDataSet.QuestionRow, Boolean)
        For Each testResultDetailRow As MosDataSet.TestResultDetailRow In testResultRows
            If testResultDetailRow.QuestionRow Is Nothing Then Continue For
            Dim questionRow As MosDataSet.QuestionRow = testResultDetailRow.QuestionRow
            If questionRow Is Nothing Then Continue For
            If results.ContainsKey(questionRow) = False Then
                results.Add(questionRow, True)
            End If
            If testResultDetailRow.IsSuccess = False Then
                results(questionRow) = False
            End If
        Next
        For Each succuess As Boolean In results.Values
            If succuess = True Then
                successCount += 1
            End If
        Next

        ' The auto-increment seed is set to −(rows + 1), so with 10 rows already present the seed
        ' becomes −11.
        Me.DataSource.TestResult.TestResultIdColumn.AutoIncrementSeed = -1 * (Me.DataSource.TestResult.Rows.Count + 1)
        Dim testResultRow As MosDataSet.TestResultRow = Me.DataSource.TestResult.NewTestResultRow
        'TestId(By Test Table PK Integer)をセット。
        testResultRow.TestId = _currentTestContent.TestRow.TestId

        ' Also covers an empty result list, so the division below never uses a zero count.
        If successCount = 0 Then
            testResultRow.IsSuccess = False
            testResultRow.Point = 0
        Else
            ' In VB, "/" divides as Double and the result is rounded when stored as Integer. For
            ' example 2 of 3 gives 666.67, stored as 667.
            Dim scorePoint As Integer = (successCount / results.Count) * 1000
            ' 成功率
            testResultRow.IsSuccess = AssemblyUtility.GetSuccessPoint <= scorePoint
            testResultRow.Point = scorePoint
        End If
        ' The stopwatch was stopped while paused and while scoring, so this is the active
        ' answering time only.
        testResultRow.RequiredTime = _realModeStopwatch.Elapsed
        testResultRow.TestDate = Now
        Dim resultFileInfo As FileInfo = FileUtility.GetFileInfoPriorityOne(_currentTestContent.CurrentQuestionFile)
        ' In /L debug runs the saved file is the debug path, or the last answer file when no path
        ' was given, instead of the work copy.
        If IsDebugReal Then
            If DebugRealPath Is Nothing Then
                resultFileInfo = FileUtility.GetLastAnswerFileInfo(_currentTestContent.CurrentQuestion)
            Else
                resultFileInfo = Instance.DebugRealPath
            End If
        End If
        ' The setting is compared with the exact text "True", so any other value, including
        ' "true", stores the file as a copy on disk.
        Dim IsResultFileToBinaly As Boolean = AssemblyUtility.GetResourceText(ResourceNames.IsResultFileToBinaly).Equals("True")
        If resultFileInfo IsNot Nothing AndAlso resultFileInfo.Exists Then
            'Accessのバージョンを限定するため　Office2013のテスト結果ファイルをデータセットにバイナリ保存
            If IsResultFileToBinaly = True Then
                Try
                    ' The whole file is read into WorkFile. A read failure is logged, and the
                    ' result is still saved without the bytes.
                    Using fs As New FileStream(resultFileInfo.FullName, FileMode.Open, FileAccess.Read)
                        Using br As New BinaryReader(fs)
                            testResultRow.WorkFile = br.ReadBytes(fs.Length)
                            testResultRow.WorkFileName = resultFileInfo.Name
                        End Using
                    End Using
                Catch ex As Exception
                    '失敗してもアプリの実行を続ける(テスト後を終える)
                    LogUtility.WriteException(ex, TraceEventType.Error, "回答ファイルバイナリ化")
                End Try
            Else
                ' The copy's name is built from the test date with
                ' My.Resources.ResultFileNameFormat. The cleanup below rebuilds the same name to
                ' delete it, so the two formulas must stay the same.
                testResultRow.SetWorkFileNull()
                testResultRow.WorkFileName = resultFileInfo.Name
                Dim copiedResultFileName As String = Path.Combine(Path.GetDirectoryName(FileUtility.ResultDataPath), String.Format(My.Resources.ResultFileNameFormat, testResultRow.TestDate.ToString("yyyyMMdd_hhmmss"), String.Empty))
                resultFileInfo.CopyTo(copiedResultFileName, True)
            End If
        End If

        ' The header row is added first so its TestResultId can be given to every detail row added
        ' after it.
        Me.DataSource.TestResult.AddTestResultRow(testResultRow)
        For Each testResultDetailRow As MosDataSet.TestResultDetailRow In testResultRows
            testResultDetailRow.TestResultId = testResultRow.TestResultId
            Me.DataSource.TestResultDetail.AddTestResultDetailRow(testResultDetailRow)
        Next

        ' 規定件数を超過してデータがある場合、削除する
        Dim removeCount As Integer = Me.DataSource.TestResult.Rows.Count - CInt(My.Resources.TestReslutMaxCount)
        ' When the saved results exceed TestReslutMaxCount, the extra rows that come first by
        ' TestResultId descending are removed. For example, a limit of 100 with 102 rows removes
        ' two.
        If 0 < removeCount Then
            Dim removeTestResults As New List(Of MosDataSet.TestResultRow)
            Dim sortedTestResults As MosDataSet.TestResultRow() = CType(Me.DataSource.TestResult.Select(String.Empty, "TestResultId DESC"), MosDataSet.TestResultRow())
            For index As Integer = 0 To removeCount - 1
                removeTestResults.Add(sortedTestResults(index))
            Next

            For Each removeTestResult As MosDataSet.TestResultRow In removeTestResults
                Dim removeTestResultDetails As New List(Of MosDataSet.TestResultDetailRow)
                ' The details are copied into a list before removal, so the child-row collection
                ' is not changed while it is being read.
                For Each testResultDetail As MosDataSet.TestResultDetailRow In removeTestResult.GetTestResultDetailRows
                    removeTestResultDetails.Add(testResultDetail)
                Next
                For Each removeTestResultDetail As MosDataSet.TestResultDetailRow In removeTestResultDetails
                    Me.DataSource.TestResultDetail.RemoveTestResultDetailRow(removeTestResultDetail)
                Next

                '過去のテスト結果のアプリケーションファイル削除
                ' TestResultDetailData テストデータの削除
                If IsResultFileToBinaly = False Then
                    ' A copied result file is deleted only when results are stored as files. A
                    ' failed delete is ignored.
                    Dim removeTestDataFileInfo As FileInfo = New FileInfo(Path.Combine(Path.GetDirectoryName(FileUtility.ResultDataPath), String.Format(My.Resources.ResultFileNameFormat, removeTestResult.TestDate.ToString("yyyyMMdd_hhmmss"), String.Empty)))
                    If (removeTestDataFileInfo.Exists = True) Then
                        Try
                            removeTestDataFileInfo.Delete()
                        Catch ex As Exception

                        End Try
                    End If
                End If
                Me.DataSource.TestResult.RemoveTestResultRow(removeTestResult)
            Next
        End If

        ' An IOException asks the user to Retry or Cancel. Cancel leaves the data unsaved but
        ' still returns the row. A False result from SaveResultDataSet loops again without asking.
        Do
            Try
                If DataSetUtility.SaveResultDataSet(Me.DataSource) Then
                    Exit Do
                End If
            Catch ioe As IOException
                If MessageBox.Show(String.Format(My.Resources.MessageNotEnoughSpaceOrNotReadyRetry, FileUtility.ResultDataPath), AssemblyUtility.GetApplicationName(Nothing), MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = System.Windows.Forms.DialogResult.Retry Then
                    Continue Do
                End If
                Exit Do
            Catch ex As Exception
                Throw ex
            End Try
        Loop
        Return testResultRow
    End Function

    ''' <summary>
    ''' Returns one detail row per task, in task order, for each task that has a verifier entry. A
    ''' task with no entry adds no row, and an entry with a Nothing verifier throws.
    ''' </summary>
    Private Function Verify(ByVal questionRow As MosDataSet.QuestionRow) As List(Of MosDataSet.TestResultDetailRow)
        ' 採点する
        Dim verifiers As Dictionary(Of MosDataSet.QuestionTaskRow, AbstractVerifier) = VerifierFactory.GetVerifiers(questionRow)
        Dim results As New List(Of MosDataSet.TestResultDetailRow)

        For Each questionTaskRow As MosDataSet.QuestionTaskRow In questionRow.GetQuestionTaskRows()
            For Each verifier As KeyValuePair(Of MosDataSet.QuestionTaskRow, AbstractVerifier) In verifiers
                ' Matching is by QuestionTaskId, so task rows from different row objects still
                ' find their verifier.
                If verifier.Key.QuestionTaskId = questionTaskRow.QuestionTaskId Then
                    Dim v As AbstractVerifier = verifier.Value
                    If v Is Nothing Then
                        Throw New InvalidOperationException(String.Format("Verifierクラス が存在しません。 現在のQuestionTaskId:{0} 用のVerifierクラスを Verifier\Test{1}\ に作成してください。", questionTaskRow.QuestionTaskId, questionRow.TestRow.Sort))
                    End If

                    Dim testResultDetailRow As MosDataSet.TestResultDetailRow = Me.DataSource.TestResultDetail.NewTestResultDetailRow
                    ' Rows are numbered by task number here. Real-mode marking replaces these with
                    ' running numbers across all questions.
                    testResultDetailRow.Number = questionTaskRow.Number
                    testResultDetailRow.QuestionRow = questionRow
                    Dim resultFileInfo As FileInfo = FileUtility.GetFileInfoPriorityOne(_currentTestContent.CurrentQuestionFile)
                    ' Each verifier gets the question, the saved answer file and the mode, and
                    ' returns whether that task was done correctly.
                    testResultDetailRow.IsSuccess = v.isSuccess(questionRow, resultFileInfo, _currentTestContent.TestMode)
                    results.Add(testResultDetailRow)

                    Exit For
                End If
            Next
        Next

        Return results
    End Function

    ''' <summary>
    ''' Runs every 100 ms in real mode. It updates the remaining time on the command bar and checks
    ''' the limit.
    ''' </summary>
    Private Sub _realModeTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles _realModeTimer.Tick
        ' 残り時間を設定
        Dim realModeTimeLimitMinutes As Integer = AssemblyUtility.GetRealModeTimeLimit
        ' The limit is converted to milliseconds, so 50 minutes becomes 3,000,000 ms and is
        ' compared with the elapsed time.
        Dim realModeTimeLimit As Long = realModeTimeLimitMinutes * 60 * 1000
        ' Remaining time is the limit minus elapsed time, so 50 minutes with 12 minutes 30 seconds
        ' used shows 37 minutes 30 seconds.
        _command.RequiredTime = New TimeSpan(0, realModeTimeLimitMinutes, 0).Subtract(_realModeStopwatch.Elapsed)

        ' 規定時間チェック
        If realModeTimeLimit < _realModeStopwatch.ElapsedMilliseconds Then
            Me.ArriveTimeLimit()
        End If
    End Sub

    ''' <summary>
    ''' Each time the instructions form is activated, the command bar is brought back in front so
    ''' the instructions cannot cover it.
    ''' </summary>
    Private Sub UnTopMostChildForm_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles _instructions.Activated
        _command.ShowFront()
    End Sub


    ''' <summary>
    ''' Returns True when Office has no modal window. Otherwise it shows a notice, worded for the
    ''' time limit when isTimeLimit is True, and returns False.
    ''' </summary>
    Friend Function CheckOfficeApplicationDialog(ByVal isTimeLimit As Boolean) As Boolean
        If _currentOfficeManager.HasModalWindow Then
            If isTimeLimit Then
                MessageBox.Show(AssemblyUtility.GetMessageText(MessageTypes.MessageOfficeDialogIsOpenAndTimeLimit), AssemblyUtility.GetApplicationName(Nothing), MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification)
            Else
                MessageBox.Show(AssemblyUtility.GetMessageText(MessageTypes.MessageOfficeDialogIsOpen), AssemblyUtility.GetApplicationName(Nothing), MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification)
            End If
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' When the Office manager reports a forced shutdown, the user is told and the event is logged.
    ''' Environment.Exit(0) then ends the process without the settings restore that AbortTest
    ''' performs.
    ''' </summary>
    Private Sub _currentOfficeManager_ForceKilled(ByVal sender As Object, ByVal e As EventArgs) Handles _currentOfficeManager.ForceKilled
        MessageBox.Show(String.Format(My.Resources.MessageOfficeClashed, AssemblyUtility.GetCourseName), AssemblyUtility.GetResourceText(ResourceNames.MenuForm_Text), MessageBoxButtons.OK, MessageBoxIcon.Error)
        LogUtility.WriteEntry(System.Reflection.MethodBase.GetCurrentMethod(), "Officeアプリケーション不正終了による模擬テストプログラム強制停止", TraceEventType.Information)
        Environment.Exit(0)
    End Sub
End Class
