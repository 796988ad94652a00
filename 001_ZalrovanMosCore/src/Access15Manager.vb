' Drives one shared Microsoft Access instance over COM. It starts Access on demand, opens and
' tracks database files, and positions and shows the main window. It also reports which tables,
' queries, forms and reports exist or are open, and shuts Access down. Most COM members are
' fetched into a local and handed to ComObjectRelease in a Finally. Files opened by OpenInner are
' kept in _files (path to DAO Database) until Close, CloseAll or CompleteQuit drops them. Dialogs
' raised during opening and DoCmdSave are closed by CheckAndCloseAccessDialog watcher threads,
' which share dialogHandles under lockObject and are stopped with Thread.Abort.
Imports System.Threading
Imports System.IO
Imports System.Diagnostics
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports Zalrovan.Mos.Core.User32APIUtility
Imports System.Drawing
Imports System.Linq
Imports System.Collections.Generic

Public Class Access15Manager
    Inherits AbstractOfficeManager

    ''' <summary>
    ''' Backing field for Instance: set on the first read and then reused for the rest of the
    ''' process.
    ''' </summary>
    Private Shared _instance As Access15Manager
    Private isDisposedValue As Boolean = False
    ''' <summary>
    ''' These HRESULT constants are compared against COMException.ErrorCode or Exception.HResult.
    ''' FILE_NOT_FOUND is turned into FileNotFoundException by the open methods. The other three
    ''' make SaveInner and SaveWithOutFileInner return quietly.
    ''' </summary>
    Const FILE_NOT_FOUND As Integer = &H800A03EC
    Const RPC_NOT_FOUND As Integer = &H800706BA
    Const RPC_E_CALL_REJECTED As Integer = &H80010001
    Const CAN_NOT_SAVE_BY_DIALOG As Integer = &H800A11FD
    ''' <summary>
    ''' Maps each path passed to OpenInner to the DAO Database that Access reported as current right
    ''' after opening it. Created on the first open and set back to Nothing by CompleteQuit. Keys
    ''' are plain Hashtable string keys, so two differently written paths to one file are separate
    ''' entries.
    ''' </summary>
    Dim _files As Hashtable
    ''' <summary>
    ''' Read only in CompleteQuit: while True, the Quit call and the process wait are skipped, but
    ''' the COM reference is still released.
    ''' </summary>
    Private _isApplicationVisible As Boolean
    ''' <summary>
    ''' Guards dialogHandles, which the watcher threads started by DoCmdSave and
    ''' EnabledConfirmationDialog read and change at the same time.
    ''' </summary>
    Private lockObject As Object = New Object()
    ''' <summary>
    ''' Window handles a watcher has already claimed, so several watchers running at once do not
    ''' send WM_CLOSE to the same dialog. DoCmdSave empties it before starting its watchers.
    ''' </summary>
    Private dialogHandles As New List(Of IntPtr)

    ''' <summary>
    ''' Private, so Instance is the only way to obtain a manager.
    ''' </summary>
    Private Sub New()

    End Sub

    Public Shared ReadOnly Property Instance() As Access15Manager
        Get
            If _instance Is Nothing Then
                _instance = New Access15Manager()
            End If
            Return _instance
        End Get
    End Property

    ''' <summary>
    ''' Only records that disposal happened; no COM object is released here, since that work is done
    ''' by CompleteQuit.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not Me.isDisposedValue Then
            If disposing Then
            End If
        End If
        Me.isDisposedValue = True
    End Sub

    ''' <summary>
    ''' 起動中のアプリケーション
    ''' </summary>
    Private WithEvents _application As Microsoft.Office.Interop.Access.Application
    ''' <summary>
    ''' Reading this starts Access through NewApplication when no instance is held. So any member
    ''' that goes through Application, HWnd for example, can launch Access. TargetFile and CanVerify
    ''' test _application first and do not.
    ''' </summary>
    Public ReadOnly Property Application() As Microsoft.Office.Interop.Access.Application
        Get
            If _application Is Nothing Then
                _application = NewApplication()
            End If
            Return _application
        End Get
    End Property

    ''' <summary>
    ''' OpenApplicationで起動する実行ファイルのProgId
    ''' </summary>
    Protected Overrides ReadOnly Property ApplicationProgID As String
        Get
            ' The ProgID NewApplication passes to CreateObject.
            Return "Access.Application.15"
        End Get
    End Property

    ''' <summary>
    ''' OpenApplicationで起動する実行ファイルが2016の場合のProgId
    ''' </summary>
    Protected Overrides ReadOnly Property Application2016ProgID As String
        Get
            Return "Access.Application.16"
        End Get
    End Property

    ''' <summary>
    ''' このOfficeマネージャーが扱うアプリケーションの種別
    ''' </summary>
    Public Overrides ReadOnly Property ApplicationType As ApplicationType
        Get
            Return Mos.Core.ApplicationType.Access2013
        End Get
    End Property

    ''' <summary>
    ''' Each of the four position setters stores its value and then calls MoveWindow with all four
    ''' current values. Setting Left, Top, Width and Height in turn therefore moves the window four
    ''' times, and the early moves use whatever the other fields still hold (zero before they are
    ''' first set).
    ''' </summary>
    Private _top As Integer
    ''' <summary>
    ''' ウィンドウのTop座標
    ''' </summary>
    Public Overrides Property Top As Integer
        Get
            Return _top
        End Get
        Set(value As Integer)
            _top = value
            MoveWindow()
        End Set
    End Property
    Private _left As Integer
    ''' <summary>
    ''' ウィンドウのLeft座標
    ''' </summary>
    Public Overrides Property Left As Integer
        Get
            Return _left
        End Get
        Set(value As Integer)
            _left = value
            MoveWindow()
        End Set
    End Property
    Private _width As Integer
    ''' <summary>
    ''' ウィンドウの幅
    ''' </summary>
    Public Overrides Property Width As Integer
        Get
            Return _width
        End Get
        Set(value As Integer)
            _width = value
            MoveWindow()
        End Set
    End Property
    Private _height As Integer
    ''' <summary>
    ''' ウィンドウの高さ
    ''' </summary>
    Public Overrides Property Height As Integer
        Get
            Return _height
        End Get
        Set(value As Integer)
            _height = value
            MoveWindow()
        End Set
    End Property

    ''' <summary>
    ''' The setter records the state and calls ShowWindow with a different command for each of
    ''' Normal, Maximized and Minimized. The getter returns the last value set here, not the
    ''' window's real state.
    ''' </summary>
    Private _windowsState As FormWindowState
    Public Overrides Property WindowState As FormWindowState
        Get
            Return _windowsState
        End Get
        Set(value As FormWindowState)
            _windowsState = value
            Select Case value
                Case FormWindowState.Normal
                    ShowWindow(New IntPtr(HWnd), 1)
                Case FormWindowState.Maximized
                    ShowWindow(New IntPtr(HWnd), 3)
                Case FormWindowState.Minimized
                    ShowWindow(New IntPtr(HWnd), 2)
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Any failure, including Access not being reachable, gives -1. SaveInner, SaveWithOutFileInner
    ''' and HasModalWindow test for that value before using the handle.
    ''' </summary>
    Public Overrides ReadOnly Property HWnd As Integer
        Get
            Try
                Return Me.Application.hWndAccessApp
            Catch ex As Exception
                Return -1
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing without starting Access when none is running or no database is open.
    ''' Otherwise the path comes from DAO Database.Name, and the wrapper is released in the Finally
    ''' even on the return path.
    ''' </summary>
    Public Overrides ReadOnly Property TargetFile As System.IO.FileInfo
        Get
            If _application Is Nothing Then
                Return Nothing
            End If

            Dim db As Microsoft.Office.Interop.Access.DAO.Database = Nothing
            Try
                db = Me.Application.CurrentDb()
                If db Is Nothing Then
                    Return Nothing
                End If

                Return New System.IO.FileInfo(db.Name)
            Finally
                ComObjectRelease(db)
                db = Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' True exactly when Access is running and CurrentDb returns a database; it never starts
    ''' Access.
    ''' </summary>
    Public Overrides ReadOnly Property CanVerify As Boolean
        Get
            If _application Is Nothing Then
                Return False
            End If
            Dim db As Microsoft.Office.Interop.Access.DAO.Database = Nothing
            Try
                db = _application.CurrentDb()
                Return db IsNot Nothing
            Finally
                ComObjectRelease(db)
            End Try
        End Get
    End Property


    ''' <summary>
    ''' ウィンドウを移動します
    ''' </summary>
    Protected Overridable Sub MoveWindow()
        ' Left and top are passed as stored, while width and height are first multiplied by 1.332.
        ' A Width of 600 and Height of 400 become 799.2 and 532.8 before being passed on. An HWnd
        ' of -1 becomes an IntPtr of -1.
        User32APIUtility.MoveWindow(New IntPtr(Me.HWnd), _left, _top, _width * 1.332, _height * 1.332, True)
    End Sub

    ''' <summary>
    ''' Turns off Access warning messages for the open database, and does nothing when none is open.
    ''' Any failure is swallowed, so the caller never sees an error from here.
    ''' </summary>
    Public Overrides Sub SetupBeforeVerifing()
        Dim docmd As Microsoft.Office.Interop.Access.DoCmd = Nothing
        Try
            docmd = Me.Application.DoCmd
            If Me.Application.CurrentDb Is Nothing Then
                Return
            End If
            docmd.SetWarnings(False)
        Catch ex As Exception
        Finally
            ComObjectRelease(docmd)
            docmd = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Returns early when Access is not running, or is already visible and should stay visible.
    ''' Showing sets Visible before UserControl; hiding clears UserControl before Visible.
    ''' </summary>
    Protected Overrides Sub ChangeVisible(isVisible As Boolean)
        If _application Is Nothing Then
            Return
        ElseIf _application.Visible AndAlso isVisible Then
                Return
        End If

        If isVisible Then
            _application.Visible = True
            _application.UserControl = True
        Else
            _application.UserControl = False
            _application.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Opens the database non-exclusively (second argument False), shows Access, and brings its
    ''' window forward. It waits for the process to go input-idle before the window setup, runs
    ''' EnabledConfirmationDialog when isConfirm is False, and only then records the file in _files.
    ''' </summary>
    Protected Overrides Sub OpenInner(filePath As String, isConfirm As Boolean)
        Try
            Application.OpenCurrentDatabase(filePath, False)
            Dim tmpApplication = Me.Application

            tmpApplication.Visible = True

            Dim pid As Integer
            ' The process id comes from the thread that owns the main Access window, so
            ' WaitForInputIdle waits on the Access process itself. That wait has no timeout.
            Dim threadId As Integer = GetWindowThreadProcessId(New IntPtr(Me.HWnd), pid)
            Using p As Process = Process.GetProcessById(pid)
                SetForegroundWindow(New IntPtr(Me.HWnd))

                p.WaitForInputIdle()
            End Using

            User32APIUtility.UserForm_Initialize(New IntPtr(Me.HWnd))

            If isConfirm = False Then
                EnabledConfirmationDialog()
            End If

            If _files Is Nothing Then
                _files = New Hashtable
            End If

            ' Hashtable.Add throws ArgumentException when the path is already registered, and by
            ' then the database has already been opened. That exception reaches the Catch below
            ' and is rethrown unchanged.
            _files.Add(filePath, Application.CurrentDb())
        Catch ex As Exception
            ' Only the COM error FILE_NOT_FOUND is translated, into a FileNotFoundException with
            ' no path or inner exception. Every other exception, COM or not, is rethrown as it is.
            If TypeOf ex Is COMException Then
                Select Case DirectCast(ex, COMException).ErrorCode
                    Case FILE_NOT_FOUND
                        Throw New System.IO.FileNotFoundException
                End Select
            End If

            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Same start-up sequence as OpenInner but without opening a database. Nothing is added to
    ''' _files, and EnabledConfirmationDialog always runs.
    ''' </summary>
    Protected Overrides Sub OpenWithOutFileInner()
        Try
            Application.Visible = True

            Dim pid As Integer
            Dim threadId As Integer = GetWindowThreadProcessId(New IntPtr(Me.HWnd), pid)
            Using p As Process = Process.GetProcessById(pid)
                SetForegroundWindow(New IntPtr(Me.HWnd))

                p.WaitForInputIdle()
            End Using
            User32APIUtility.UserForm_Initialize(New IntPtr(Me.HWnd))
            EnabledConfirmationDialog()

        Catch ex As Exception
            If TypeOf ex Is COMException Then
                Select Case DirectCast(ex, COMException).ErrorCode
                    Case FILE_NOT_FOUND
                        Throw New System.IO.FileNotFoundException
                End Select
            End If

            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Keys are copied to a list first because Close removes entries from _files, and changing a
    ''' Hashtable while enumerating it throws InvalidOperationException.
    ''' </summary>
    Public Overrides Sub CloseAll()
        If _files IsNot Nothing Then
            Dim paths As New Generic.List(Of String)
            For Each entry As System.Collections.DictionaryEntry In _files
                paths.Add(entry.Key)
            Next
            For Each path As String In paths
                Me.Close(path)
            Next
        End If
    End Sub
    ''' <summary>
    ''' ファイルを閉じます
    ''' </summary>
    ''' <param name="filePath">閉じるファイルのパス</param>
    Public Overrides Sub Close(filePath As String)
        ' Unknown paths, and a manager that never opened a file, are ignored.
        If _files Is Nothing Then
            Return
        End If

        Dim db As Microsoft.Office.Interop.Access.DAO.Database = Nothing
        If _files.ContainsKey(filePath) = False Then
            Return
        End If
        ' A COMException from Database.Close is swallowed and the entry is still removed. Any
        ' other exception skips the Remove below, so the path stays registered after its wrapper
        ' was released.
        Try
            db = DirectCast(_files.Item(filePath), Microsoft.Office.Interop.Access.DAO.Database)
            db.Close()
        Catch ex As COMException
        Finally
            ComObjectRelease(db)
            db = Nothing
        End Try
        _files.Remove(filePath)
    End Sub

    ''' <summary>
    ''' Does not write the file itself. It brings the Access window to the foreground and waits for
    ''' input idle, skipping even that when HWnd is -1. The three known HRESULTs end it quietly;
    ''' anything else is shown in a message box and rethrown.
    ''' </summary>
    Protected Overrides Sub SaveInner(fileName As String)
        Dim pid As Integer
        Try
            If Not Me.HWnd = -1 Then
                Dim threadId As Integer = GetWindowThreadProcessId(New IntPtr(Me.HWnd), pid)
                Using p As Process = Process.GetProcessById(pid)
                    SetForegroundWindow(New IntPtr(Me.HWnd))
                    p.WaitForInputIdle()
                End Using
            End If
        Catch ex As Exception
            If ex.HResult = RPC_NOT_FOUND Then
                'RPCサーバーが利用できない
                Return
            ElseIf ex.HResult = RPC_E_CALL_REJECTED Then
                'コールがコールの抑止によって拒否された
                Return
            ElseIf ex.HResult = CAN_NOT_SAVE_BY_DIALOG Then
                'このデータベースは保存できません。
                Return
            Else
                MessageBox.Show(ex.ToString)
                Throw
            End If
        End Try
    End Sub

    'Accessのみ使用する保存処理
    Public Sub DoCmdSave(objectType As Microsoft.Office.Interop.Access.AcObjectType, objectName As String)
        ' Emptying dialogHandles lets the new watchers treat every dialog as unclaimed, including
        ' handles left from an earlier save.
        Dim docmd As Microsoft.Office.Interop.Access.DoCmd = Nothing
        dialogHandles.Clear()

        Try
            docmd = Me.Application.DoCmd
            Dim loadedState As Boolean = False
            ' The loaded check runs before any watcher starts, so an unsupported objectType throws
            ' without creating threads. A name that does not exist counts as not loaded.
            Select Case objectType
                Case Microsoft.Office.Interop.Access.AcObjectType.acForm
                    loadedState = Me.IsLoadedForm(objectName)
                Case Microsoft.Office.Interop.Access.AcObjectType.acQuery
                    loadedState = Me.IsLoadedQuery(objectName)
                Case Microsoft.Office.Interop.Access.AcObjectType.acReport
                    loadedState = Me.IsLoadedReport(objectName)
                Case Microsoft.Office.Interop.Access.AcObjectType.acTable
                    loadedState = Me.IsLoadedTable(objectName)
                Case Else
                    '実装されていない場合(AcObjectType固定なので対応しなければならない)
                    Throw New InvalidEnumArgumentException("保存時のLoadedチェックが未実装のAcObjectTypeです。")
            End Select

            '保存ダイアログを避けるために監視スレッドをたてる
            Dim threads As New List(Of Thread)
            ' Three watchers poll for Access dialogs during the save. Each stops on its own after
            ' about ten seconds if it is not aborted first.
            For i = 1 To 3
                Dim thread As New Thread(New ThreadStart(AddressOf CheckAndCloseAccessDialog))
                threads.Add(thread)
                thread.Start()
            Next

            ' When the object is not loaded, the watchers are started and then aborted at once
            ' without Save being called.
            If loadedState = True Then
                'ロードされていない時に保存を実行すると新規保存になる
                Try
                    docmd.Save(objectType, objectName)
                Catch ex As Exception
                    ' A failed save is passed on to the caller, after the watchers are aborted.
                    For Each thread In threads
                        thread.Abort()
                    Next
                    Throw
                End Try
            End If

            ' Reached after a successful or skipped save; aborting also ends watchers that are
            ' still sleeping between polls.
            For Each thread In threads
                thread.Abort()
            Next

        Catch ex As Exception
            ' Every failure ends here and is passed on to the caller, including the
            ' InvalidEnumArgumentException for an unsupported objectType.
            Throw
        Finally
            ComObjectRelease(docmd)
        End Try

    End Sub

    ''' <summary>
    ''' Same foreground-and-wait sequence as SaveInner. Every path returns Nothing, so callers never
    ''' receive a file list.
    ''' </summary>
    Protected Overrides Function SaveWithOutFileInner() As System.Collections.Generic.List(Of System.IO.FileInfo)
        Dim pid As Integer
        Try
            If Not Me.HWnd = -1 Then
                Dim threadId As Integer = GetWindowThreadProcessId(New IntPtr(Me.HWnd), pid)
                Using p As Process = Process.GetProcessById(pid)
                    SetForegroundWindow(New IntPtr(Me.HWnd))
                    p.WaitForInputIdle()
                End Using
            End If
        Catch ex As Exception
            If ex.HResult = RPC_NOT_FOUND Then
                'RPCサーバーが利用できない
                Return Nothing
            ElseIf ex.HResult = RPC_E_CALL_REJECTED Then
                'コールがコールの抑止によって拒否された
                Return Nothing
            ElseIf ex.HResult = CAN_NOT_SAVE_BY_DIALOG Then
                'このデータベースは保存できません。
                Return Nothing
            Else
                MessageBox.Show(ex.ToString)
                Throw
            End If
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Only minimizes the Access window; the process keeps running, and ending it is left to
    ''' CompleteQuit.
    ''' </summary>
    Protected Overrides Sub QuitInner()
        If _application Is Nothing Then
            Return
        Else
            Me.WindowState = FormWindowState.Minimized
        End If
    End Sub

    ''' <summary>
    ''' True only while CompleteQuit runs; its Finally resets it whatever the outcome.
    ''' </summary>
    Private _isApplicationQuiting As Boolean = False
    ''' <summary>
    ''' このオフィスマネージャーを終了します。
    ''' この際、複数の場所から参照されていても強制的に終了します。
    ''' </summary>
    ''' <returns>正常終了した場合はTrue</returns>
    Public Overrides Function CompleteQuit() As Boolean
        ' Always returns True. An error other than RPC_NOT_FOUND is shown in a message box rather
        ' than thrown.
        _isApplicationQuiting = True
        Windows.Forms.Clipboard.Clear()
        '使用中のファイルを閉じる
        If _files IsNot Nothing Then
            ' The database wrappers are released without calling Close, so the databases stay open
            ' inside Access until Quit ends it.
            For Each entry As DictionaryEntry In _files
                Dim db As Object = entry.Value
                ComObjectRelease(db)
            Next
            _files = Nothing
        End If

        Try
            'アプリケーション実体が無いもしくは表示中なら終了処理は行わない
            If Not _application Is Nothing AndAlso _isApplicationVisible = False Then
                LogUtility.WriteEntry(MethodInfo.GetCurrentMethod(), "終了処理を開始", TraceEventType.Information)

                '操作を終了
                _application.Quit(Microsoft.Office.Interop.Access.AcQuitOption.acQuitSaveAll)

                '正常終了する場合、MSACCESS.EXEプロセスが無くなっている。
                '正常終了することを信じタイムアウト時間を設けず、プロセスが無くなるまで待つ。
                'waitは正常に終了したかを確認する為に実施している側面もあるため、
                '強制終了に見える形で終了してよい場合は呼び出し側で強制終了することとする。
                Dim terminatedSafely As Boolean = False
                Try
                    ' Checked right after Quit and then every 200 ms until no MSACCESS process
                    ' remains.
                    Do
                        If Not OfficeManagerFactory.IsAlreadyRunOfficeApplication() Then
                            LogUtility.WriteEntry(MethodInfo.GetCurrentMethod(), "MSACCESS.EXEプロセスが無くなったことを確認", TraceEventType.Information)
                            terminatedSafely = True
                            Exit Do
                        End If

                        Thread.Sleep(200)
                    Loop
                Catch ex As Exception
                    'RPCサーバーとの通信網が絶たれた段階で終了する。
                    LogUtility.WriteEntry(MethodInfo.GetCurrentMethod(), "RPCサーバ接続不能を確認", TraceEventType.Information)
                    ' An exception while polling is taken to mean Access has gone away, so it also
                    ' counts as finished.
                    terminatedSafely = True
                End Try

                If Not terminatedSafely Then
                    ForceQuit()
                End If
            End If

        Catch ex As Exception
            If ex.HResult = RPC_NOT_FOUND Then
                'RPCサーバーが利用できない
            Else
                MessageBox.Show(ex.ToString)
            End If
        Finally
            ' Runs whether or not Quit happened, so the manager always forgets the instance and
            ' the next Application read starts a fresh Access.
            ComObjectRelease(_application)
            _application = Nothing
            _isApplicationQuiting = False
        End Try

        GC.Collect()
        LogUtility.WriteEntry(MethodInfo.GetCurrentMethod(), "GC.Collect完了", TraceEventType.Information)

        Return True
    End Function

    ''' <summary>
    ''' Acts on every process named MSACCESS, not only the one this manager started. Each is asked
    ''' to close its main window, given up to 3000 ms, and killed if still running. The
    ''' Win32Exception catch is outside the loop, so one such failure leaves the remaining processes
    ''' untouched; any other exception propagates before the last log line.
    ''' </summary>
    Private Sub ForceQuit()
        Try
            GC.Collect()
            'CloseMainWindowを呼ぼう！
            For Each process As Process In Process.GetProcessesByName("MSACCESS")
                LogUtility.WriteEntry(
                    MethodInfo.GetCurrentMethod(),
                    String.Format("CloseMainWindow 呼び出し前 ProcId:{0}", process.Id),
                    TraceEventType.Information)
                process.CloseMainWindow()
                LogUtility.WriteEntry(
                    MethodInfo.GetCurrentMethod(),
                    String.Format("WaitForExit 呼び出し前 ProcId:{0}", process.Id),
                    TraceEventType.Information)
                process.WaitForExit(3000)
                If Not process.HasExited Then
                    LogUtility.WriteEntry(
                        MethodInfo.GetCurrentMethod(),
                        String.Format("Access 2013 終了処理:プロセスが存在しているため、process.Killを開始 ProcId:{0}", process.Id),
                        TraceEventType.Information)
                    process.Kill()
                End If
                process.Dispose()
            Next
        Catch ex As Win32Exception
            '続ける
        End Try
        LogUtility.WriteEntry(MethodInfo.GetCurrentMethod(), "Access 2013 終了処理完了", TraceEventType.Information)
    End Sub

    ''' <summary> アプリケーションを前面に表示します。 </summary>
    Public Overrides Sub BringToFront()
        ' Restores the window through the WindowState setter before asking for the foreground.
        Me.WindowState = FormWindowState.Normal
        SetForegroundWindow(Me.HWnd)
    End Sub

    Public Overrides Sub Activate()
        '処理無し
    End Sub

    ''' <summary>
    ''' Calls Marshal.ReleaseComObject until the wrapper's count reaches zero. This detaches the
    ''' runtime wrapper for every holder in this process, not just the caller, and later use of it
    ''' raises InvalidComObjectException. The ByRef argument is set to Nothing in the Finally even
    ''' when releasing throws; Nothing and non-COM values are only cleared.
    ''' </summary>
    Public Shared Sub ComObjectRelease(ByRef comObject As Object)
        Try
            If comObject IsNot Nothing AndAlso Marshal.IsComObject(comObject) Then
                Dim result As Integer = 0
                Do
                    result = Marshal.ReleaseComObject(comObject)
                Loop While result > 0
            End If
        Finally
            comObject = Nothing
        End Try
    End Sub

    '拡張子が関連付けられたアプリケーションか
    Protected Overrides Function IsAssociatedExtension(extension As String) As Boolean
        ' The associated command line is split on spaces, and a leading quoted token is rebuilt by
        ' appending the following tokens until one ends in a quote. Example: "C:\My Apps\db.exe"
        ' "%1" splits into "C:\My, Apps\db.exe" and "%1"; the first two are joined and then
        ' trimmed of quotes to C:\My Apps\db.exe. An unquoted command uses its first token as is,
        ' and a quote that never closes returns False.
        Dim path As String = FindAssociatedExecutableFile(extension)
        If String.IsNullOrWhiteSpace(path) Then
            Return False
        End If

        Dim splitedCommand As String() = path.Split(" ")
        If splitedCommand.Length < 1 Then
            Return False
        End If
        Dim index As Integer = 0
        Dim command = splitedCommand(index)
        Do Until command.StartsWith("""") = False OrElse (command.Length > 1 AndAlso command.EndsWith(""""))
            index = index + 1
            If splitedCommand.Length < index + 1 Then
                Return False
            End If
            command &= Space(1)
            command &= splitedCommand(index)

            If command.EndsWith("""") Then
                Exit Do
            End If
        Loop
        command = command.Trim(""""c)

        Dim exeFile As New FileInfo(command)
        If exeFile.Exists = False Then
            Return False
        End If

        ' A missing executable has already returned False. A file without version resources
        ' reports a major part of 0, which also gives False.
        With FileVersionInfo.GetVersionInfo(exeFile.FullName)
            'Microsoft Office Access 2013のバージョンは15
            Return .FileMajorPart = 15
        End With
    End Function

    ''' <summary>
    ''' モーダルなウィンドウが存在するか
    ''' </summary>
    ''' <returns>モーダルなウィンドウが存在する場合True</returns>
    Public Overrides Function HasModalWindow() As Boolean
        ' A disabled main window counts as modal. When the window is enabled, the answer comes
        ' from HasNonModalWindow. With no window (-1) the result is False.
        If Me.HWnd = -1 Then
            Return False
        End If
        'ビジー中に表示されるもの
        Dim isEnabled As Boolean = IsWindowEnabled(New IntPtr(Me.HWnd))
        If Not isEnabled Then
            Return True
        End If

        Return HasNonModalWindow()
    End Function

    ''' <summary>
    ''' Builds a snapshot of which reports, tables and forms are open, in that order; queries are
    ''' not recorded. An exception part way through leaves the lists filled so far and still returns
    ''' the status.
    ''' </summary>
    <DebuggerStepThrough>
    Protected Overrides Function NewCurrentStatus() As AbstractStatus
        Dim status As New Access15Status(Me)

        Dim crtPrj As Microsoft.Office.Interop.Access.CurrentProject = Nothing
        Dim crtData As Microsoft.Office.Interop.Access.CurrentData = Nothing
        Dim objReport As Microsoft.Office.Interop.Access.AccessObject = Nothing
        Dim objForm As Microsoft.Office.Interop.Access.AccessObject = Nothing
        Dim objTable As Microsoft.Office.Interop.Access.AccessObject = Nothing
        Try
            crtPrj = Me.Application.CurrentProject
            crtData = Me.Application.CurrentData
            For Each objReport In crtPrj.AllReports
                If objReport.IsLoaded = True Then
                    status.OpenedReportNames.Add(objReport.Name)
                End If
            Next
            ' Tables come from CurrentData, while reports and forms come from CurrentProject.
            ' IsLoaded is read once per object during the scan.
            For Each objTable In crtData.AllTables
                If objTable.IsLoaded = True Then
                    status.OpenedTableNames.Add(objTable.Name)
                End If

            Next
            For Each objForm In crtPrj.AllForms
                If objForm.IsLoaded = True Then
                    status.OpenedFormNames.Add(objForm.Name)
                End If
            Next
        Catch ex As Exception
        Finally
            ComObjectRelease(objReport)
            objReport = Nothing
            ComObjectRelease(objForm)
            objForm = Nothing
            ComObjectRelease(objTable)
            objTable = Nothing
            ComObjectRelease(crtPrj)
            crtPrj = Nothing
            ComObjectRelease(crtData)
            crtData = Nothing
        End Try

        Return status
    End Function

    ''' <summary>
    ''' ステータスの設定
    ''' </summary>
    ''' <param name="status"></param>
    Protected Overrides Sub SetStatus(status As AbstractStatus)
        ' Only casts the argument, so a status of any other type throws InvalidCastException.
        ' Nothing from the status is applied to Access.
        Dim accself15 = DirectCast(status, Access15Status)
    End Sub

    ''' <summary>
    ''' Returns a status with no manager and empty lists.
    ''' </summary>
    Protected Overrides Function NewDefaultStatus() As AbstractStatus
        Dim status = New Access15Status()
        Return status
    End Function

    ''' <summary>
    ''' Pumps pending window messages, then tries CreateObject with ApplicationProgID up to ten
    ''' times (i from 0 to 9) with no pause between attempts. The tenth failure is rethrown; earlier
    ''' ones are discarded.
    ''' </summary>
    <DebuggerStepThrough>
    Private Function NewApplication() As Microsoft.Office.Interop.Access.Application
        Windows.Forms.Application.DoEvents()
        'アプリケーションの起動を行う
        Dim max As Integer = 9
        Dim i As Integer = 0
        While (-1 < i) AndAlso (i <= max)
            Try
                Return DirectCast(CreateObject(ApplicationProgID), Microsoft.Office.Interop.Access.Application)
            Catch ex As Exception
                If i = max Then
                    Throw
                End If
            End Try
            i += 1
        End While

        Return Nothing
    End Function
#Region "状態取得"

    ''' <summary>
    ''' 書き込み中か(共有で開かれているのか、それ以外なのか) Trueの場合書き込み中
    ''' </summary>
    ''' <returns></returns>
    <DebuggerStepThrough>
    Public Function IsCurrentDBExclusive() As Boolean
        'http://www.atmarkit.co.jp/fdotnet/dotnettips/858filestatus/FileStatus.html
        Dim fileInfo = TargetFile
        ' No running Access, or no open database, counts as not exclusive.
        If fileInfo Is Nothing Then
            Return False
        End If

        ' Dir gives an empty result for a missing file, which also returns False. Otherwise the
        ' file is opened for read/write while allowing others read/write. Any failure to open,
        ' such as a sharing violation or denied access, returns True.
        If String.IsNullOrEmpty(Dir(fileInfo.FullName)) = False Then
            Try
                Using fs As FileStream = File.Open(fileInfo.FullName, FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite)
                    fs.Close()
                End Using
            Catch ex As Exception
                Return True
            End Try
        End If
        Return False
    End Function

    ''' <summary>
    ''' 読み取り専用かを判定します。(ファイル操作、DB操作で判定)
    ''' </summary>
    ''' <returns></returns>
    <DebuggerStepThrough>
    Public Function IsReadonly() As Boolean
        ' Also returns True when no database is open, because reading Updatable on Nothing fails
        ' and lands in the Catch.
        Dim db As Microsoft.Office.Interop.Access.DAO.Database = Nothing
        Try
            db = Me.Application.CurrentDb()
            Return Not db.Updatable
        Catch ex As Exception
            'ファイルの確認＝保存確認ダイアログが出現
            Return True
        Finally
            ComObjectRelease(db)
            db = Nothing
        End Try
    End Function
#End Region

#Region "IsLoadedチェック"

#Region "モーダルチェック"
    ''' <summary>
    ''' The Static lists are built on the first call on this instance and reused. The method returns
    ''' True as soon as the inherited overload reports a window for one caption, passing the
    ''' named-object captions each time.
    ''' </summary>
    Protected Overloads Function HasNonModalWindow() As Boolean
        Static dialogCaptions As New List(Of String) _
            From {"bosa_sdm_msword", "NUIDialog"}
        '名前付きオブジェクト参照 アドインMOSが表示するダイアログ
        Static dialogNamedObjectCaptions As New List(Of String) _
            From {"新しい行頭文字の定義"}

        For Each caption In dialogCaptions
            If HasNonModalWindow(caption, dialogNamedObjectCaptions) Then
                Return True
            End If
        Next

        Return False
    End Function
#End Region


    ''' <summary>
    ''' Typed view of the base class's LastStatus. The DirectCast throws InvalidCastException if the
    ''' base holds a status of another type.
    ''' </summary>
    Public ReadOnly Property LastStatus As Access15Status
        Get
            Return DirectCast(MyBase.LastStatus, Access15Status)
        End Get
    End Property
#End Region

    ''' <summary>
    ''' The watcher starts before ExecuteMso so it is already polling when the Access Options dialog
    ''' appears. If it is still running after ExecuteMso returns, it is aborted. Any exception,
    ''' including one from ExecuteMso, is logged and not thrown.
    ''' </summary>
    Private Sub EnabledConfirmationDialog()
        Try
            'ダイアログの表示が判明しているのでそのままクローズする
            Dim openedClosedDialogThread As New Thread(New ThreadStart(AddressOf CheckAndCloseAccessDialog))
            openedClosedDialogThread.Start()

            '確認ダイアログを有効にする
            Me.Application.CommandBars.ExecuteMso("ApplicationOptionsDialog")

            If openedClosedDialogThread.IsAlive = True Then
                openedClosedDialogThread.Abort()
                LogUtility.WriteEntry(MethodInfo.GetCurrentMethod(), "CheckAndCloseAccessDialog Aborted", TraceEventType.Information)
            End If
        Catch ex As Exception
            LogUtility.WriteException(ex, TraceEventType.Error, "確認ダイアログを有効化時例外")
        End Try
    End Sub

    ''' <summary>
    ''' Accessは特殊でダイアログが表示できる場合は常にdialogHandles.Countが１以上になっている
    ''' </summary>
    ''' <remarks></remarks>
    <DebuggerStepThrough>
    Private Sub CheckAndCloseAccessDialog()
        ' Each pass sleeps 100 ms and adds 100 to checkTime, and the loop exits once checkTime
        ' exceeds 10000. A watcher that is never aborted therefore runs 101 passes, about 10.1
        ' seconds.
        Dim checkTime As Integer = 0
        Try
            While True
                If 10000 < checkTime Then
                    Exit While
                End If
                checkTime += 100
                Thread.Sleep(100)
                Dim dialogHandle As IntPtr = New IntPtr(0)
                ' Search and claim happen under lockObject so two watchers cannot add the same
                ' handle. The Access Options title is tried first, and a window titled Microsoft
                ' Access is looked for only when that finds nothing unclaimed.
                SyncLock lockObject
                    If dialogHandle.ToInt32 = 0 Then
                        dialogHandle = User32APIUtility.FindWindow(Nothing, "Access のオプション")
                        LogUtility.WriteEntry(MethodInfo.GetCurrentMethod(), String.Format("Access のオプション {0}", dialogHandle.ToInt32.ToString), TraceEventType.Information)
                    End If
                    If dialogHandles.Contains(dialogHandle) Then dialogHandle = IntPtr.Zero
                    If dialogHandle.ToInt32 = 0 Then
                        dialogHandle = User32APIUtility.FindWindow(Nothing, "Microsoft Access")
                        LogUtility.WriteEntry(MethodInfo.GetCurrentMethod(), String.Format("Microsoft Access {0}", dialogHandle.ToInt32.ToString), TraceEventType.Information)
                    End If

                    ' A match on the main Access window itself is skipped, so only other windows
                    ' get WM_CLOSE. Continue While inside SyncLock still releases the lock.
                    If dialogHandle.ToInt32 = Me.HWnd Then
                        Continue While
                    End If
                    If dialogHandles.Contains(dialogHandle) Then dialogHandle = IntPtr.Zero
                    'ここでShiftを抑止にしない限りダイアログは表示されますが
                    'クローズできるならShift抑止する必要はありません･･･
                    If dialogHandle.ToInt32 = 0 Then
                        Continue While
                    End If

                    ' The handle is claimed before any message is sent, and the claim is kept if
                    ' bringing the window forward fails.
                    dialogHandles.Add(dialogHandle)
                End SyncLock

                If SetForegroundWindow(dialogHandle) = 0 Then
                    Continue While
                End If
                Windows.Forms.Application.DoEvents()
                LogUtility.WriteEntry(MethodInfo.GetCurrentMethod(), String.Format("SendMessage WM_CLOSE {0}", dialogHandle.ToInt32.ToString), TraceEventType.Information)
                SendMessage(dialogHandle, WM_CLOSE, New IntPtr(0), New IntPtr(0))
                Windows.Forms.Application.DoEvents()
                ' If the window still reports a child after WM_CLOSE, the claim is dropped so a
                ' later pass of this or another watcher can try again. Otherwise the handle stays
                ' claimed.
                If Not IntPtr.Zero.Equals(GetWindow(dialogHandle, GetWindow_Cmd.GW_CHILD)) Then
                    SyncLock lockObject
                        dialogHandles.Remove(dialogHandle)
                    End SyncLock
                End If
            End While
        Catch ex As ThreadAbortException
            ' Abort from DoCmdSave or EnabledConfirmationDialog lands here. The runtime raises
            ' ThreadAbortException again at the end of this block, which ends the thread.
            Debug.WriteLine("ダイアログ終了監視スレッドを停止")
        Catch ex As Exception
            LogUtility.WriteException(ex, TraceEventType.Error, "ダイアログ終了監視スレッド実行中例外")
        End Try
    End Sub

    ''' <summary>
    ''' Existence is checked first by a full scan, and the object is then looked up by name. Any
    ''' failure, including Access not responding, gives False.
    ''' </summary>
    <DebuggerStepThrough>
    Public Function IsLoadedTable(tableName As String) As Boolean
        If Not IsExistsTable(tableName) Then
            Return False
        End If

        Dim crtData As Microsoft.Office.Interop.Access.CurrentData = Nothing
        Dim obj As Microsoft.Office.Interop.Access.AccessObject = Nothing
        Try
            crtData = Me.Application.CurrentData
            obj = crtData.AllTables(tableName)
            Return obj.IsLoaded
        Catch ex As Exception
            Return False
        Finally
            ComObjectRelease(obj)
            obj = Nothing
            ComObjectRelease(crtData)
            crtData = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Same pattern as IsLoadedTable, over CurrentData.AllQueries.
    ''' </summary>
    <DebuggerStepThrough>
    Public Function IsLoadedQuery(queryName As String) As Boolean
        If Not IsExistsQuery(queryName) Then
            Return False
        End If

        Dim crtData As Microsoft.Office.Interop.Access.CurrentData = Nothing
        Dim obj As Microsoft.Office.Interop.Access.AccessObject = Nothing
        Try
            crtData = Me.Application.CurrentData
            obj = crtData.AllQueries(queryName)
            Return obj.IsLoaded
        Catch ex As Exception
            Return False
        Finally
            ComObjectRelease(obj)
            obj = Nothing
            ComObjectRelease(crtData)
            crtData = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Forms come from CurrentProject rather than CurrentData; an unknown name or any failure gives
    ''' False.
    ''' </summary>
    <DebuggerStepThrough>
    Public Function IsLoadedForm(formName As String) As Boolean
        If Not IsExistsForm(formName) Then
            Return False
        End If
        Dim crtPrj As Microsoft.Office.Interop.Access.CurrentProject = Nothing
        Dim obj As Microsoft.Office.Interop.Access.AccessObject = Nothing
        Try
            crtPrj = Me.Application.CurrentProject
            obj = crtPrj.AllForms(formName)
            Return obj.IsLoaded
        Catch ex As Exception
            Return False
        Finally
            ComObjectRelease(obj)
            obj = Nothing
            ComObjectRelease(crtPrj)
            crtPrj = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Same pattern as IsLoadedForm, over CurrentProject.AllReports.
    ''' </summary>
    <DebuggerStepThrough>
    Public Function IsLoadedReport(reportName As String) As Boolean
        If Not IsExistsReport(reportName) Then
            Return False
        End If
        Dim crtPrj As Microsoft.Office.Interop.Access.CurrentProject = Nothing
        Dim obj As Microsoft.Office.Interop.Access.AccessObject = Nothing
        Try
            crtPrj = Me.Application.CurrentProject
            obj = crtPrj.AllReports(reportName)
            Return obj.IsLoaded
        Catch ex As Exception
            Return False
        Finally
            ComObjectRelease(obj)
            obj = Nothing
            ComObjectRelease(crtPrj)
            crtPrj = Nothing
        End Try
    End Function

    ''' <summary>
    ''' True when the command bar named Relationship exists and is visible. A missing bar, or any
    ''' other failure, gives False.
    ''' </summary>
    Public Function IsLoadedRelationship() As Boolean
        Dim bars As Microsoft.Office.Core.CommandBars = Nothing
        Dim bar As Microsoft.Office.Core.CommandBar = Nothing
        Try
            bars = Me.Application.CommandBars
            bar = bars.Item("Relationship")
            Return bar.Visible
        Catch ex As Exception
            Return False
        Finally
            ComObjectRelease(bar)
            bar = Nothing
            ComObjectRelease(bars)
            bars = Nothing
        End Try
    End Function

#Region "開くメソッド"

    ''' <summary>
    ''' A table that does not exist is ignored silently, but failures from DoCmd.OpenTable reach the
    ''' caller. Tables open in edit mode.
    ''' </summary>
    <DebuggerStepThrough>
    Public Sub OpenTable(tableName As String, view As Microsoft.Office.Interop.Access.AcView)
        If Not IsExistsTable(tableName) Then
            Return
        End If
        Dim docmd As Microsoft.Office.Interop.Access.DoCmd = Nothing
        Try
            docmd = Me.Application.DoCmd
            docmd.OpenTable(tableName, view, Microsoft.Office.Interop.Access.AcOpenDataMode.acEdit)
        Finally
            ComObjectRelease(docmd)
        End Try
    End Sub

    ''' <summary>
    ''' Same as OpenTable, for queries.
    ''' </summary>
    <DebuggerStepThrough>
    Public Sub OpenQuery(QueryName As String, view As Microsoft.Office.Interop.Access.AcView)
        If Not IsExistsQuery(QueryName) Then
            Return
        End If
        Dim docmd As Microsoft.Office.Interop.Access.DoCmd = Nothing
        Try
            docmd = Me.Application.DoCmd
            docmd.OpenQuery(QueryName, view, Microsoft.Office.Interop.Access.AcOpenDataMode.acEdit)
        Finally
            ComObjectRelease(docmd)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the form with its own data-mode settings in a normal window; filter, where-condition
    ''' and open arguments are left as Missing.Value. An unknown form is ignored.
    ''' </summary>
    <DebuggerStepThrough>
    Public Sub OpenForm(formName As String, view As Microsoft.Office.Interop.Access.AcFormView)
        If Not IsExistsForm(formName) Then
            Return
        End If
        Dim docmd As Microsoft.Office.Interop.Access.DoCmd = Nothing
        Try
            docmd = Me.Application.DoCmd
            docmd.OpenForm(formName, view, Missing.Value, Missing.Value, Microsoft.Office.Interop.Access.AcFormOpenDataMode.acFormPropertySettings, Microsoft.Office.Interop.Access.AcWindowMode.acWindowNormal, Missing.Value)
        Finally
            ComObjectRelease(docmd)
        End Try
    End Sub

    ''' <summary>
    ''' Filter, where-condition and open arguments are left as Missing.Value, and the report opens
    ''' in a normal window. An unknown report is ignored.
    ''' </summary>
    <DebuggerStepThrough>
    Public Sub OpenReport(reportName As String, view As Microsoft.Office.Interop.Access.AcView)
        If Not IsExistsReport(reportName) Then
            Return
        End If
        Dim docmd As Microsoft.Office.Interop.Access.DoCmd = Nothing
        Try
            docmd = Me.Application.DoCmd
            docmd.OpenReport(reportName, view, Missing.Value, Missing.Value, Microsoft.Office.Interop.Access.AcWindowMode.acWindowNormal, Missing.Value)
        Finally
            ComObjectRelease(docmd)
        End Try
    End Sub
#End Region

#Region "閉じるメソッド"

    ''' <summary>
    ''' Uses acSavePrompt, so Access may ask whether to save changes. Unlike CloseForm and
    ''' CloseReport, errors here reach the caller.
    ''' </summary>
    Public Sub CloseTable(tableName As String)
        Dim docmd As Microsoft.Office.Interop.Access.DoCmd = Nothing

        Try
            docmd = Me.Application.DoCmd
            docmd.Close(Microsoft.Office.Interop.Access.AcObjectType.acTable, tableName, Microsoft.Office.Interop.Access.AcCloseSave.acSavePrompt)
        Finally
            ComObjectRelease(docmd)
        End Try
    End Sub

    ''' <summary>
    ''' Discards changes by default (acSaveNo), and any exception from DoCmd.Close is swallowed.
    ''' </summary>
    <DebuggerStepThrough>
    Public Sub CloseForm(formName As String, Optional saveOption As Microsoft.Office.Interop.Access.AcCloseSave = Microsoft.Office.Interop.Access.AcCloseSave.acSaveNo)
        Dim docmd As Microsoft.Office.Interop.Access.DoCmd = Nothing
        Try
            docmd = Me.Application.DoCmd
            docmd.Close(Microsoft.Office.Interop.Access.AcObjectType.acForm, formName, saveOption)
        Catch ex As Exception
            Return
        Finally
            ComObjectRelease(docmd)
        End Try
    End Sub

    ''' <summary>
    ''' Same as CloseForm, for reports.
    ''' </summary>
    <DebuggerStepThrough>
    Public Sub CloseReport(reportName As String, Optional saveOption As Microsoft.Office.Interop.Access.AcCloseSave = Microsoft.Office.Interop.Access.AcCloseSave.acSaveNo)
        Dim docmd As Microsoft.Office.Interop.Access.DoCmd = Nothing
        Try
            docmd = Me.Application.DoCmd
            docmd.Close(Microsoft.Office.Interop.Access.AcObjectType.acReport, reportName, saveOption)
        Catch ex As Exception
            Return
        Finally
            ComObjectRelease(docmd)
        End Try
    End Sub
#End Region

#Region "存在チェック"

    ''' <summary>
    ''' Names are matched with String.Equals, which is case-sensitive and ordinal, so "Orders" does
    ''' not find "orders". Every enumerated object is released in the inner Finally, including the
    ''' one that matched. A Nothing name throws inside the Try and gives False.
    ''' </summary>
    <DebuggerStepThrough>
    Public Function IsExistsTable(tableName As String) As Boolean
        Dim crtData As Microsoft.Office.Interop.Access.CurrentData = Nothing
        Dim obj As Microsoft.Office.Interop.Access.AccessObject = Nothing
        Try
            crtData = Me.Application.CurrentData
            For Each obj In crtData.AllTables
                Try
                    If tableName.Equals(obj.Name) Then
                        Return True
                    End If
                Finally
                    ComObjectRelease(obj)
                    obj = Nothing
                End Try
            Next
            Return False
        Catch ex As Exception
            Return False
        Finally
            ComObjectRelease(crtData)
            crtData = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Same scan as IsExistsTable, over AllQueries.
    ''' </summary>
    Public Function IsExistsQuery(queryName As String) As Boolean
        Dim crtData As Microsoft.Office.Interop.Access.CurrentData = Nothing
        Dim obj As Microsoft.Office.Interop.Access.AccessObject = Nothing
        Try
            crtData = Me.Application.CurrentData
            For Each obj In crtData.AllQueries
                Try
                    If queryName.Equals(obj.Name) Then
                        Return True
                    End If
                Finally
                    ComObjectRelease(obj)
                    obj = Nothing
                End Try
            Next
            Return False
        Catch ex As Exception
            Return False
        Finally
            ComObjectRelease(crtData)
            crtData = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Same scan over CurrentProject.AllForms.
    ''' </summary>
    <DebuggerStepThrough>
    Public Function IsExistsForm(formName As String) As Boolean
        Dim crtPrj As Microsoft.Office.Interop.Access.CurrentProject = Nothing
        Dim obj As Microsoft.Office.Interop.Access.AccessObject = Nothing
        Try
            crtPrj = Me.Application.CurrentProject
            For Each obj In crtPrj.AllForms
                Try
                    If formName.Equals(obj.Name) Then
                        Return True
                    End If
                Finally
                    ComObjectRelease(obj)
                    obj = Nothing
                End Try
            Next
            Return False
        Catch ex As Exception
            Return False
        Finally
            ComObjectRelease(crtPrj)
            crtPrj = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Same scan over CurrentProject.AllReports.
    ''' </summary>
    <DebuggerStepThrough>
    Public Function IsExistsReport(reportName As String) As Boolean
        Dim crtPrj As Microsoft.Office.Interop.Access.CurrentProject = Nothing
        Dim obj As Microsoft.Office.Interop.Access.AccessObject = Nothing
        Try
            crtPrj = Me.Application.CurrentProject
            For Each obj In crtPrj.AllReports
                Try
                    If reportName.Equals(obj.Name) Then
                        Return True
                    End If
                Finally
                    ComObjectRelease(obj)
                    obj = Nothing
                End Try
            Next
            Return False
        Catch ex As Exception
            Return False
        Finally
            ComObjectRelease(crtPrj)
            crtPrj = Nothing
        End Try
    End Function

#End Region

#Region "数取得"

    ''' <summary>
    ''' Tables whose names start with MSys are left out, so Customers, MSysObjects, MSysQueries and
    ''' Orders count as 2. The previous item is released before each new one is fetched, and any
    ''' failure returns 0.
    ''' </summary>
    <DebuggerStepThrough>
    Public Function GetTableCount() As Integer
        Dim crtData As Microsoft.Office.Interop.Access.CurrentData = Nothing
        Dim objs As Microsoft.Office.Interop.Access.AllObjects = Nothing
        Dim obj As Microsoft.Office.Interop.Access.AccessObject = Nothing
        Try
            crtData = Me.Application.CurrentData
            objs = crtData.AllTables
            Dim count As Integer = 0
            For i As Integer = 0 To objs.Count - 1
                ComObjectRelease(obj)
                obj = objs.Item(i)
                If obj.Name.StartsWith("MSys") Then
                    Continue For
                End If
                count += 1
            Next
            Return count
        Catch ex As Exception
            Return 0
        Finally
            ComObjectRelease(obj)
            obj = Nothing
            ComObjectRelease(objs)
            objs = Nothing
            ComObjectRelease(crtData)
            crtData = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Every query is counted, with no name filter; any failure returns 0.
    ''' </summary>
    <DebuggerStepThrough>
    Public Function GetQueryCount() As Integer
        Dim crtData As Microsoft.Office.Interop.Access.CurrentData = Nothing
        Dim obj As Microsoft.Office.Interop.Access.AccessObject = Nothing
        Try
            crtData = Me.Application.CurrentData
            Return crtData.AllQueries.Count
        Catch ex As Exception
            Return 0
        Finally
            ComObjectRelease(obj)
            obj = Nothing
            ComObjectRelease(crtData)
            crtData = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Every form is counted; any failure returns 0.
    ''' </summary>
    <DebuggerStepThrough>
    Public Function GetFormCount() As Integer
        Dim crtPrj As Microsoft.Office.Interop.Access.CurrentProject = Nothing
        Dim objs As Microsoft.Office.Interop.Access.AllObjects = Nothing
        Try
            crtPrj = Me.Application.CurrentProject
            objs = crtPrj.AllForms
            Return objs.Count
        Catch ex As Exception
            Return 0
        Finally
            ComObjectRelease(objs)
            objs = Nothing
            ComObjectRelease(crtPrj)
            crtPrj = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Every report is counted; any failure returns 0.
    ''' </summary>
    <DebuggerStepThrough>
    Public Function GetReportCount() As Integer
        Dim crtPrj As Microsoft.Office.Interop.Access.CurrentProject = Nothing
        Dim objs As Microsoft.Office.Interop.Access.AllObjects = Nothing
        Try
            crtPrj = Me.Application.CurrentProject
            objs = crtPrj.AllReports
            Return objs.Count
        Catch ex As Exception
            Return 0
        Finally
            ComObjectRelease(objs)
            objs = Nothing
            ComObjectRelease(crtPrj)
            crtPrj = Nothing
        End Try
    End Function
#End Region

    ''' <summary>
    ''' 現在接続中のAccessオブジェクトMicrosoft.Office.Interop.Access.Application
    ''' ナビゲーションウィンドウ スタートページ/テーブル/クエリ/フォーム/レポート/マクロ
    ''' ツールバー
    ''' リレーションシップ
    ''' </summary>
    Public Class Access15Status
        Inherits AbstractStatus
        ''' <summary>
        ''' Set only by the constructor that takes a manager. The parameterless constructor used by
        ''' NewDefaultStatus leaves it Nothing.
        ''' </summary>
        Private ReadOnly _manager As Access15Manager
        ''' <summary>
        ''' The three name lists are filled by NewCurrentStatus through the read-only properties.
        ''' Those properties return the live lists, so callers can change their contents.
        ''' </summary>
        Private ReadOnly _openedReportNames As New Generic.List(Of String)
        Private ReadOnly _openedTableNames As New Generic.List(Of String)
        Private ReadOnly _openedFormNames As New Generic.List(Of String)

        Public Sub New()
        End Sub

        Public Sub New(manager As Access15Manager)
            _manager = manager
        End Sub

        Public ReadOnly Property OpenedTableNames() As Generic.List(Of String)
            Get
                Return _openedTableNames
            End Get
        End Property

        ''' <summary>
        ''' 現在開かれているレポートの名称一覧
        ''' </summary>
        Public ReadOnly Property OpenedReportNames() As Generic.List(Of String)
            Get
                Return _openedReportNames
            End Get
        End Property
        ''' <summary>
        ''' 現在開かれているフォームの名称一覧
        ''' </summary>
        Public ReadOnly Property OpenedFormNames() As Generic.List(Of String)
            Get
                Return _openedFormNames
            End Get
        End Property
    End Class
End Class
