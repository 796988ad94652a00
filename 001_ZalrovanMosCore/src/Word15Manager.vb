' Drives a Word 2013 instance through COM automation for the shared office-manager base class. The
' instance is started lazily from its ProgID and reached through a single shared manager. Opened
' documents are tracked in a hashtable keyed by the path they were opened with, and Close, Save
' and Quit look them up there. Focus handling depends on HWnd, which briefly renames Word's
' caption to find its top-level window. Quitting sets a flag that the DocumentBeforeClose handler
' checks: outside a quit, any close Word raises is cancelled with a message.
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Windows.Forms

Public Class Word15Manager
    Inherits AbstractOfficeManager

#Region " Singleton Implementations "
    ''' <summary>
    ''' The one shared manager. It is created on the first read of Instance and kept for the life of
    ''' the process.
    ''' </summary>
    Private Shared _instance As Word15Manager

    Private Sub New()
    End Sub

    Public Shared ReadOnly Property Instance() As Word15Manager
        Get
            If _instance Is Nothing Then
                _instance = New Word15Manager()
            End If
            Return _instance
        End Get
    End Property
#End Region

    Private isDisposedValue As Boolean = False        ' 重複する呼び出しを検出するには

    '   IDisposable
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not Me.isDisposedValue Then
            If disposing Then
            End If
        End If
        ' The flag is set on every call, so a second Dispose does nothing. No resources are freed
        ' here; Word is released in QuitInner.
        Me.isDisposedValue = True
    End Sub

#Region " Word Specific "

#Region " Properties "

    Private WithEvents _application As Microsoft.Office.Interop.Word.Application
    Public ReadOnly Property Application() As Microsoft.Office.Interop.Word.Application
        Get
            If _application Is Nothing Then
                ' The first read starts Word (or attaches to it) through the version-15 ProgID.
                ' Because _application is declared WithEvents, assigning it also hooks the
                ' DocumentBeforeClose handler.
                _application = CType(CreateObject(ApplicationProgID), Microsoft.Office.Interop.Word.Application)

            End If
            Return _application
        End Get
    End Property

    Private _documents As Microsoft.Office.Interop.Word.Documents
    Private ReadOnly Property Documents() As Microsoft.Office.Interop.Word.Documents
        Get
            If _documents Is Nothing Then
                ' The Documents collection is cached so that QuitInner can release it separately
                ' from the application.
                _documents = Application.Documents
            End If
            Return _documents
        End Get
    End Property

    Private _isApplicationVisible As Boolean

#End Region

#End Region

#Region " Const "

    Const FILE_NOT_FOUND As Integer = &H800A03EC

    Const RPC_NOT_FOUND As Integer = &H800706BA
    Const RPC_E_CALL_REJECTED As Integer = &H80010001
    Const CAN_NOT_SAVE_BY_DIALOG As Integer = &H800A11FD

#End Region

#Region " Properties "

#Region " Override "

    Protected Overrides ReadOnly Property ApplicationProgID() As String
        Get
            Return "Word.Application.15"
        End Get
    End Property

    Protected Overrides ReadOnly Property Application2016ProgID() As String
        Get
            Return "Word.Application.16"
        End Get
    End Property

    Public Overrides ReadOnly Property ApplicationType() As ApplicationType
        Get
            Return Core.ApplicationType.Word2013
        End Get
    End Property

    '  ウィンドウの位置
    Private _top As Integer
    ''' <summary>
    ''' The getter returns the last value set through this property, not Word's current position.
    ''' Moving the window inside Word does not update it.
    ''' </summary>
    Public Overrides Property Top() As Integer
        Get
            Return _top
        End Get
        Set(ByVal Value As Integer)
            _top = Value
            Application.Top = Value
        End Set
    End Property

    '  ウィンドウの位置
    Private _left As Integer
    Public Overrides Property Left() As Integer
        Get
            Return _left
        End Get
        Set(ByVal Value As Integer)
            _left = Value
            Application.Left = Value
        End Set
    End Property

    '  ウィンドウの幅
    Private _width As Integer
    Public Overrides Property Width() As Integer
        Get
            Return _width
        End Get
        Set(ByVal Value As Integer)
            _width = Value
            Application.Width = _width
        End Set
    End Property

    '  ウィンドウの高さ
    Private _height As Integer
    Public Overrides Property Height() As Integer
        Get
            Return _height
        End Get
        Set(ByVal Value As Integer)
            _height = Value
            Application.Height = _height
        End Set
    End Property

    '  ウィンドウの状態
    Private _windowsState As System.Windows.Forms.FormWindowState
    Public Overrides Property WindowState() As System.Windows.Forms.FormWindowState
        Get
            Return _windowsState
        End Get
        Set(ByVal value As System.Windows.Forms.FormWindowState)
            _windowsState = value
            ' FormWindowState has only these three values, so each one maps to the matching Word
            ' window state.
            Select Case value
                Case System.Windows.Forms.FormWindowState.Normal
                    Application.WindowState = Microsoft.Office.Interop.Word.WdWindowState.wdWindowStateNormal
                Case System.Windows.Forms.FormWindowState.Maximized
                    Application.WindowState = Microsoft.Office.Interop.Word.WdWindowState.wdWindowStateMaximize
                Case System.Windows.Forms.FormWindowState.Minimized
                    Application.WindowState = Microsoft.Office.Interop.Word.WdWindowState.wdWindowStateMinimize
            End Select
        End Set

    End Property

    ''' <summary>
    ''' Word does not expose its window handle here. Instead the caption is set to a fresh GUID, so
    ''' the window title becomes "&lt;active window caption&gt; - &lt;guid&gt;" and can be found
    ''' exactly by FindWindow. The old caption is then restored. Any failure gives -1, and callers
    ''' check for that value.
    ''' </summary>
    Public Overrides ReadOnly Property HWnd() As Integer
        Get
            Try
                Dim beforeCaption As String = Application.Caption
                Dim captionText As String = Application.ActiveWindow.Caption
                Dim guidText As String = Guid.NewGuid.ToString

                Application.Caption = guidText

                Dim hwndPtr As IntPtr = User32APIUtility.FindWindow(Nothing, String.Format("{0} - {1}", captionText, guidText))
                Application.Caption = beforeCaption
                Return hwndPtr.ToInt32
            Catch ex As Exception

                Return -1

            End Try

        End Get
    End Property

    Public Overrides ReadOnly Property TargetFile() As System.IO.FileInfo
        Get
            Return Nothing
        End Get
    End Property

    Public Overrides ReadOnly Property CanVerify() As Boolean
        Get
            Return True
        End Get
    End Property

#End Region

#End Region

#Region " Methods "

#Region " Override "

    ''' <summary>
    ''' Puts the document into a plain state before it is saved or closed. A split second pane is
    ''' closed, normal or outline view is switched to print view, and any header, footer or note
    ''' pane goes back to the main text.
    ''' </summary>
    Protected Sub ChangeNormalView(ByVal file As Microsoft.Office.Interop.Word.Document)

        Try

            '  画面分割を解除
            If file.ActiveWindow.View.SplitSpecial <> Microsoft.Office.Interop.Word.WdSpecialPane.wdPaneNone Then

                file.ActiveWindow.Panes(2).Close()

            End If

            If file.ActiveWindow.ActivePane.View.Type = Microsoft.Office.Interop.Word.WdViewType.wdNormalView OrElse _
                file.ActiveWindow.ActivePane.View.Type = Microsoft.Office.Interop.Word.WdViewType.wdOutlineView Then

                file.ActiveWindow.ActivePane.View.Type = Microsoft.Office.Interop.Word.WdViewType.wdPrintView

            End If

            If file.ActiveWindow.ActivePane.View.SeekView <> Microsoft.Office.Interop.Word.WdSeekView.wdSeekMainDocument Then

                file.ActiveWindow.ActivePane.View.SeekView = Microsoft.Office.Interop.Word.WdSeekView.wdSeekMainDocument

            End If

        Catch ex As Exception

            'ファイルをCloseする時にエラーにより処理が停止してしまうことがあるため、エラーが発生したら
            'その処理をスキップする
        End Try


    End Sub

    '  表示・非表示を切り替える
    Protected Overrides Sub ChangeVisible(ByVal isVisible As Boolean)
        If _application Is Nothing Then Return
        _application.Visible = isVisible
    End Sub

    Private _files As Hashtable
    ''' <summary>
    ''' Opens the file, brings Word's process to the foreground and waits for it to become idle,
    ''' then records the document under filePath. Hashtable.Add throws on a duplicate key, so
    ''' opening the same path twice fails. That exception is not a COMException and is rethrown
    ''' unchanged.
    ''' </summary>
    Protected Overloads Overrides Sub OpenInner(ByVal filePath As String, ByVal isConfirm As Boolean)

        Try

            Dim file As Microsoft.Office.Interop.Word.Document = Documents.Open(FileName:=filePath)
            Dim app As Microsoft.Office.Interop.Word.Application = file.Application

            '  起動完了まではタイマを置く
            Thread.Sleep(1000)

            ''#全体ファイルが開いた状態
            Dim procId As Integer
            ' The process id comes from the window found by HWnd. WaitForInputIdle then blocks
            ' until that Word process can take input.
            Dim foreGroundID As Integer = User32APIUtility.GetWindowThreadProcessId(New IntPtr(Me.HWnd), procId)
            Dim process As Process = Process.GetProcessById(procId)
            User32APIUtility.SetForegroundWindow(New IntPtr(Me.HWnd))
            process.WaitForInputIdle()
            process.Dispose()
            app.GoBack()

            If _files Is Nothing Then

                _files = New Hashtable()

            End If
            _files.Add(filePath, file)

        Catch excep As Exception

            If TypeOf excep Is COMException Then

                Dim hr As Integer = CType(excep, COMException).ErrorCode

                ' A COM error equal to FILE_NOT_FOUND is turned into FileNotFoundException. Every
                ' other error is rethrown as is.
                If hr = FILE_NOT_FOUND Then

                    Throw New FileNotFoundException()

                Else

                    Throw

                End If
            Else

                Throw

            End If

        End Try

    End Sub

    '''2009.9.8 追加

    Protected Overrides Sub OpenWithOutFileInner()

        ' Used when no file is opened: Word is made visible and focused, with the same error
        ' mapping as OpenInner.
        Dim procId As Integer

        Try
            '  Officeアプリケーションを表示する（2014.12.09）
            _application.Visible = True

            Dim foreGroundID As Integer = User32APIUtility.GetWindowThreadProcessId(New IntPtr(Me.HWnd), procId)
            Dim process As Process = Process.GetProcessById(procId)
            User32APIUtility.SetForegroundWindow(New IntPtr(Me.HWnd))
            process.WaitForInputIdle()
            process.Dispose()
            Application.GoBack()

        Catch excep As Exception

            If TypeOf excep Is COMException Then

                Dim hr As Integer = CType(excep, COMException).ErrorCode

                If hr = FILE_NOT_FOUND Then

                    Throw New FileNotFoundException()

                Else

                    Throw

                End If
            Else

                Throw

            End If

        End Try

    End Sub

    Public Overrides Sub CloseAll()

        ' Turning alerts off stops Word from showing save prompts while the documents close.
        If _application IsNot Nothing AndAlso _application.DisplayAlerts <> Microsoft.Office.Interop.Word.WdAlertLevel.wdAlertsNone Then

            _application.DisplayAlerts = Microsoft.Office.Interop.Word.WdAlertLevel.wdAlertsNone

        End If

        If _files IsNot Nothing Then

            ' The keys are copied first because Close removes entries from _files. Removing
            ' entries while the hashtable is being enumerated would make the enumerator throw.
            Dim fileNames As New List(Of String)

            Dim enumerator As IDictionaryEnumerator = _files.GetEnumerator()
            While enumerator.MoveNext()

                Dim entry As DictionaryEntry = CType( _
                                                      enumerator.Current _
                                                        , DictionaryEntry)
                fileNames.Add(CType(entry.Key, String))

            End While

            For Each fileName As String In fileNames

                Me.Close(fileName)

            Next

        End If

    End Sub

    Public Overrides Sub Close(ByVal fileName As String)

        If _application IsNot Nothing AndAlso _application.DisplayAlerts <> Microsoft.Office.Interop.Word.WdAlertLevel.wdAlertsNone Then

            _application.DisplayAlerts = Microsoft.Office.Interop.Word.WdAlertLevel.wdAlertsNone

        End If

        ' An unknown fileName makes the Hashtable indexer return Nothing, so closing a path that
        ' was never opened does nothing.
        If _files Is Nothing Then Return

        Dim file As Microsoft.Office.Interop.Word.Document = CType(_files(fileName), Microsoft.Office.Interop.Word.Document)

        If file Is Nothing Then Return

        Me.ChangeNormalView(file)

        ' The call goes through the _Document interface, because on Document the name Close is
        ' ambiguous between the Close method and the Close event.
        DirectCast(file, Microsoft.Office.Interop.Word._Document).Close()

        Me._files.Remove(fileName)

    End Sub

    '  上書き保存
    Protected Overrides Sub SaveInner(ByVal fileName As String)

        ' Only documents opened through OpenInner can be saved. An unknown name returns without an
        ' error.
        If _files Is Nothing Then Return

        Dim file As Microsoft.Office.Interop.Word.Document = CType(_files(fileName), Microsoft.Office.Interop.Word.Document)




        If file Is Nothing Then Return
        Try

            Me.ChangeNormalView(file)

            Dim procId As Integer

            ' Focus and the key presses are skipped when the Word window cannot be found.
            If HWnd <> -1 Then


                Dim foreGroundID As Integer = User32APIUtility.GetWindowThreadProcessId(New IntPtr(Me.HWnd), procId)
                Dim process As Process = Process.GetProcessById(procId)
                User32APIUtility.SetForegroundWindow(New IntPtr(Me.HWnd))
                process.WaitForInputIdle()

                ' The counter reaches 1, 2, then 3, and the loop exits after the third pass. This
                ' sends exactly three ESC keys, each followed by a wait for idle, to dismiss menus
                ' or dialogs that would block saving.
                Dim loopConter As Integer = 0
                Do

                    '最初のESC
                    System.Windows.Forms.SendKeys.Send("{ESC}")
                    process.WaitForInputIdle()

                    loopConter += 1
                    If loopConter > 2 Then Exit Do

                Loop
                process.Dispose()

            End If

            Dim template As Microsoft.Office.Interop.Word.Template

            '  グローバルテンプレート以外のテンプレートを保存
            For Each template In Application.Templates

                template.Save()

            Next

            ' A document with a VBA project is saved as a macro-enabled file beside the original.
            ' For example, C:\work\report.docx is saved as C:\work\report.docm. Other documents
            ' are saved in place.
            If file.HasVBProject Then

                Dim targDir As String = Path.GetDirectoryName(file.FullName)
                Dim name As String = Path.GetFileNameWithoutExtension(file.FullName)
                Dim ext As String = ".docm"
                Dim targ As Object = Path.Combine(targDir, name & ext)

                file.SaveAs2(FileName:=targ, FileFormat:=Microsoft.Office.Interop.Word.WdSaveFormat.wdFormatXMLDocumentMacroEnabled)

            Else

                file.Save()

            End If

        Catch excep As Exception

            ' When the RPC server is gone, the call is rejected, or the save is blocked by a
            ' dialog, the save is dropped without an error. Any other failure is shown in a
            ' message box and then rethrown.
            If excep.HResult = RPC_NOT_FOUND Then

                Return

            ElseIf excep.HResult = RPC_E_CALL_REJECTED Then

                Return

            ElseIf excep.HResult = CAN_NOT_SAVE_BY_DIALOG Then

                Return

            Else

                MessageBox.Show(excep.ToString)
                Throw

            End If

        End Try

    End Sub


    '''2009.9.8 追加

    Protected Overrides Function SaveWithOutFileInner() As List(Of FileInfo)

        ' This manager does not support saving without a file; every call throws.
        Throw New Exception("SaveWithOutFileInner:本メソッドはWord15では未対応です。")

    End Function

    '  閉じる
    Private _isApplicationQuiting As Boolean = False

    ''' <summary>
    ''' Shuts Word down in order. The quitting flag lets document closes through, alerts are turned
    ''' off, every tracked document and the Documents collection are released, and then Word is quit
    ''' if it is hidden. The handle is always released in the Finally block, followed by a full
    ''' garbage collection so the COM wrappers are finalized.
    ''' </summary>
    Protected Overrides Sub QuitInner()

        _isApplicationQuiting = True

        Clipboard.Clear()

        Try

            If _application IsNot Nothing AndAlso _application.DisplayAlerts <> Microsoft.Office.Interop.Word.WdAlertLevel.wdAlertsNone Then

                _application.DisplayAlerts = Microsoft.Office.Interop.Word.WdAlertLevel.wdAlertsNone

            End If

        Catch ex As Exception

            ' If Word's RPC server is already gone, there is nothing to quit, and the method
            ' returns at once.
            If ex.HResult = RPC_NOT_FOUND Then

                Return

            End If

        End Try

        If _files IsNot Nothing Then

            Dim enumerator As IDictionaryEnumerator = _files.GetEnumerator()
            While enumerator.MoveNext()

                Dim entry As DictionaryEntry = CType( _
                                                      enumerator.Current _
                                                        , DictionaryEntry)
                Dim file As Object = entry.Value

                ' Each tracked document's COM reference is released before the application, so
                ' Word is not kept alive by outstanding references.
                ComObjectRelease(file)

            End While

            _files = Nothing

        End If

        ComObjectRelease(_documents)
        _documents = Nothing

        Try

            '''2009.9.8 追加 非表示状態の時は、アプリをQuitを行う
            If (_application IsNot Nothing) AndAlso _
               (_isApplicationVisible = False) Then

                LogUtility.WriteEntry(MethodBase.GetCurrentMethod, "終了処理を開始", TraceEventType.Information)

                DirectCast(_application, Microsoft.Office.Interop.Word._Application).Quit()

                Dim killFlag As Boolean = False

                'Word_Applicationのインスタンスへの参照が無くなり、かつWord_Applicationに対してRPCインタフェースポインタでQuitが実行されると
                'MSWORDの名前空間は開放され、cmdファイルで用意したプロセスの終了検知に対するプロセス名「MSWORD」は無くなる（プロセス検知する時は「MSWORD」で検知すること）
                For i As Integer = 1 To 1

                    Try

                        If OfficeManagerFactory.IsAlreadyRunOfficeApplication() = False Then

                            LogUtility.WriteEntry(MethodBase.GetCurrentMethod, "MSWORD.EXEプロセスが無くなったことを確認", TraceEventType.Information)
                            killFlag = True
                            Exit For

                        Else

                            System.Threading.Thread.Sleep(200)

                        End If

                    Catch ex As Exception

                        '   RPCサーバに接続できないので、すでにWordプロセスは存在していない
                        LogUtility.WriteEntry(MethodBase.GetCurrentMethod, "RPCサーバ接続不能を確認", TraceEventType.Information)
                        killFlag = True
                        Exit For

                    End Try

                Next

                If killFlag = False Then

                    ForceQuit()

                End If

            End If

        Catch ex As Exception

            ' An RPC-not-found error here means Word has already exited, so it is not shown.
            If ex.HResult <> RPC_NOT_FOUND Then

                MessageBox.Show(ex.ToString)

            End If

        Finally

            ComObjectRelease(_application)
            _application = Nothing

            _isApplicationQuiting = False

        End Try

        GC.Collect()

        LogUtility.WriteEntry(MethodBase.GetCurrentMethod, "GC.Collect完了", TraceEventType.Information)

    End Sub

    ''' <summary>
    ''' Ends every process named WINWORD, not only the one this manager started. Each gets a close
    ''' request and up to 15 seconds to exit before it is killed. A Win32Exception stops the loop
    ''' and is swallowed.
    ''' </summary>
    Private Sub ForceQuit()

        Try

            GC.Collect()

            For Each proc As Process In Process.GetProcessesByName("WINWORD")

                LogUtility.WriteEntry(MethodBase.GetCurrentMethod, String.Format("CloseMainWindow 呼び出し前 ProcId:{0}", proc.Id), TraceEventType.Information)
                proc.CloseMainWindow()

                LogUtility.WriteEntry(MethodBase.GetCurrentMethod, String.Format("WaitForExit 呼び出し前 ProcId:{0}", proc.Id), TraceEventType.Information)
                proc.WaitForExit(15000)
                If Not proc.HasExited Then
                    LogUtility.WriteEntry(MethodBase.GetCurrentMethod, String.Format("Word 2013 終了処理:プロセスが存在しているため、process.Killを開始 ProcId:{0}", proc.Id), TraceEventType.Information)
                    proc.Kill()
                End If
                proc.Dispose()

            Next

        Catch ex As Win32Exception

        End Try
        LogUtility.WriteEntry(MethodBase.GetCurrentMethod, "Word 2013 終了処理完了", TraceEventType.Information)

    End Sub

    '' 2010.05.14 背面に隠れているアプリケーションを前面に押し上げる
    Public Overrides Sub BringToFront()

        ''#表示(１）

        Application.Visible = True

        ''#表示(２）
        User32APIUtility.SetForegroundWindow(CType(Me.HWnd, IntPtr))

    End Sub

    Public Overrides Sub Activate()

        Application.Activate()


    End Sub

#End Region

    '  Word　7 Manager.Close メソッドにて開放されないゾンビプロセスを終了する
    Public Shared Sub ComObjectRelease(ByRef comObject As Object)

        Try

            If comObject IsNot Nothing Then

                If Marshal.IsComObject(comObject) Then

                    Dim result As Integer = 0
                    Do

                        result = Marshal.ReleaseComObject(comObject)

                    Loop While result > 0

                End If

            End If

        Finally

            comObject = Nothing

        End Try

    End Sub

#Region "2017.3.31 追加 cmd対応のため."
    'エラーメッセージで問題なしとのことで追加
    Private Sub _application_DocumentBeforeClose(ByVal Doc As Microsoft.Office.Interop.Word.Document, ByRef Cancel As Boolean)
        ' The handler is raised through the WithEvents field. Outside QuitInner it shows a message
        ' and sets Cancel, so Word keeps the document open.
        If Me._isApplicationQuiting = True Then
            '終了処理中は無視
        Else
            MessageBox.Show(My.Resources.MessageAbortOfficeExit, AssemblyUtility.GetApplicationName(Nothing), MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification)
            Cancel = True
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Checks that the program registered for the extension is version 15. The command line is
    ''' split on spaces, and a quoted path is rebuilt from its pieces. For example, "C:\My
    ''' Apps\w.exe" /n gives the tokens "C:\My, Apps\w.exe" and /n. The first token is joined with
    ''' the next until one ends in a quote, and the quotes are trimmed to give C:\My Apps\w.exe.
    ''' </summary>
    Protected Overrides Function IsAssociatedExtension(ByVal extension As String) As Boolean
        Dim executable As String = AbstractOfficeManager.FindAssociatedExecutableFile(extension)
        If String.IsNullOrWhiteSpace(executable) Then
            Return False
        End If

        Dim parts As String() = executable.Split(" "c)
        If parts.Length < 1 Then
            Return False
        End If
        Dim index As Integer = 0
        Dim cand As String = parts(index)

        Do
            ' A token that starts with a quote but does not close it is joined with the next
            ' token. A lone quote character counts as unclosed. If the tokens run out first, the
            ' result is False.
            If cand.StartsWith(""""c) AndAlso Not (cand.Length > 1 AndAlso cand.EndsWith(""""c)) Then
                index += 1
                If parts.Length < index + 1 Then
                    Return False
                End If
                cand += Space(1)
                cand += parts(index)
            Else
                Exit Do
            End If

            If cand.EndsWith(""""c) Then
                Exit Do
            End If
        Loop

        cand = cand.Trim(""""c)
        Dim execPath As New FileInfo(cand)
        If execPath.Exists() = False Then
            Return False
        End If

        Dim versionInfo As FileVersionInfo = FileVersionInfo.GetVersionInfo(execPath.FullName)
        ' Only the major file version is compared, so any build of version 15 passes.
        If versionInfo.FileMajorPart <> 15 Then
            Return False
        End If

        Return True
    End Function

#Region "ダイアログ表示処理       2010.05.23"

    Public Overrides Function HasModalWindow() As Boolean

        ' Dialogs are only looked for when Word's window can be found. Otherwise the result is
        ' False.
        If Me.HWnd <> -1 Then

            Return HasNonModalWindow()

        End If

        Return False

    End Function

#End Region

#End Region

#Region " Status "

#Region " Override "

    Protected Overrides Sub SetStatus(status As AbstractOfficeManager.AbstractStatus)

        Dim word15Status As Word15Status = DirectCast(status, Word15Status)

        ' Print view is set before the zoom, so the percentage applies to that view.
        Application.ActiveWindow.View.Type = Microsoft.Office.Interop.Word.WdViewType.wdPrintView
        Application.ActiveWindow.View.Zoom.Percentage = word15Status.ZoomPercentage

    End Sub

    Protected Overrides Function NewDefaultStatus() As AbstractOfficeManager.AbstractStatus

        ' The default status is a zoom of 100 percent with no macro names.
        Dim status As New Word15Status(100)
        Return status

    End Function

    Protected Overloads Function HasNonModalWindow() As Boolean

        ' The Static lists are built on the first call and reused. A window matches by class name,
        ' together with the listed window text, through the base class overload.
        Static nonModalWindowNames As List(Of String) = New List(Of String)(New String() _
                                                 {"bosa_sdm_msword", "NUIDialog"})

        Static nonModalWindowTexts As List(Of String) = New List(Of String)(New String() _
                                                 {"新しい行頭文字の定義"})

        For Each className As String In nonModalWindowNames

            If HasNonModalWindow(className _
                                 , nonModalWindowTexts) = True Then

                Return True

            End If

        Next

        Return False

    End Function


#End Region

#Region " Public "

    ''' <summary>
    ''' Gives the base LastStatus typed as Word15Status. The cast throws if the stored status is of
    ''' another type.
    ''' </summary>
    Public Shadows ReadOnly Property LastStatus() As Word15Status
        Get
            Return DirectCast(MyBase.LastStatus, Word15Status)
        End Get
    End Property

#End Region

#Region " SubClass "

    ''' <summary>
    ''' Holds Word view settings: the zoom level and a list of macro names. Only the constructor
    ''' that takes a manager reads the zoom from Word. The other takes the value directly and leaves
    ''' _manager as Nothing.
    ''' </summary>
    Public Class Word15Status
        Inherits AbstractOfficeManager.AbstractStatus

        Private ReadOnly _manager As Word15Manager

        Public Sub New(ByVal zoomPercentage As Integer)

            Me._zoomPercentage = zoomPercentage

        End Sub

        Public Sub New(ByVal manager As Word15Manager)

            Me._manager = manager
            Me.ZoomPercentage = Me.GetZoomPercentage

        End Sub

        Private _zoomPercentage As Integer
        Public Property ZoomPercentage() As Integer
            Get
                Return Me._zoomPercentage
            End Get
            Friend Set(ByVal value As Integer)

                Me._zoomPercentage = value

            End Set
        End Property

        Private Function GetZoomPercentage() As Integer

            ' Reads the zoom of Word's active window. Without an active window, this chain fails.
            Dim app As Microsoft.Office.Interop.Word.Application = Me._manager.Application
            Dim win As Microsoft.Office.Interop.Word.Window = app.ActiveWindow
            Dim vie As Microsoft.Office.Interop.Word.View = win.View
            Dim zoo As Microsoft.Office.Interop.Word.Zoom = vie.Zoom
            Dim per As Integer = zoo.Percentage

            Return per

        End Function

        ''' <summary>
        ''' Starts as an empty list, not Nothing.
        ''' </summary>
        Private _macroNames As New List(Of String)
        Public Property MacroNames() As List(Of String)
            Get
                Return Me._macroNames
            End Get
            Friend Set(ByVal value As List(Of String))
                Me._macroNames = value
            End Set
        End Property


    End Class

#End Region

#End Region

End Class
