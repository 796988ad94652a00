' Runs a single PowerPoint instance through COM interop for the shared office-manager framework.
' It opens presentations, keeps each one in a table keyed by path, and saves, closes and quits
' them, and it passes slide-show events on to listeners. Geometry and window-state setters store
' the value locally, then push it to the application; most COM calls answer an RPC_NOT_FOUND error
' by killing PowerPoint processes and raising the base class's force-killed notification.
' OpenInner fills the file table and window handle that Close, SaveInner, HasModalWindow and
' BringToFront read later, and QuitInner releases and clears that state so the next Application
' read starts a new instance. Flags set during Close and QuitInner let the before-close handler
' tell manager-driven closes from user closes, which it cancels.
Imports DH = DocumentFormat.OpenXml
Imports DP = DocumentFormat.OpenXml.Packaging
Imports Word = Microsoft.Office.Interop.Word
Imports ExcelPlus = Microsoft.Office.Interop.Excel
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports PowerPoint15Wrapper = Zalrovan.Mos.Core.PowerPoint2013Wrapper
Imports IO = System.IO
Imports System.Runtime.InteropServices

Public Class PowerPoint15Manager
	Inherits AbstractOfficeManager

#Region "singleton pattern"
	''' <summary>
	''' Holds the single instance; with the constructor private, Instance is the only way to obtain
	''' one, and it creates the object on first read.
	''' </summary>
	Private Shared _instance As PowerPoint15Manager
	Private Sub New()
	End Sub

	Public Shared ReadOnly Property Instance() As PowerPoint15Manager
		Get
			If _instance Is Nothing Then
				_instance = New PowerPoint15Manager
			End If
			Return _instance
		End Get
	End Property
#End Region

#Region "IDisposable Support"
	''' <summary>
	''' Set by Dispose whatever the value of disposing; Dispose frees no resources itself.
	''' </summary>
	Private isDisposedValue As Boolean = False        ' 重複する呼び出しを検出するには

	' IDisposable
	Protected Overrides Sub Dispose(disposing As Boolean)
		If Not Me.isDisposedValue Then
			If disposing Then
			End If
		End If
		Me.isDisposedValue = True
	End Sub

#End Region

#Region " COM定数 エラーコード "
	''' <summary>
	''' HRESULT values compared with COMException.ErrorCode or Exception.HResult; RPC_NOT_FOUND
	''' leads to ForceKill in most handlers, and SaveInner returns quietly on several of the others.
	''' </summary>
	Private Const FILE_NOT_FOUND As Integer = -2146827284
	Private Const PRESENTATION_NOT_FOUND As Integer = -2147188720
	Private Const RPC_NOT_FOUND As Integer = -2147023174
	Private Const RPC_E_CALL_REJECTED As Integer = -2147418111
	Private Const CAN_NOT_SAVE_BY_DIALOG As Integer = -2146823683
	Private Const CAN_NOT_OVERWRITE_SAVE_OR_ACTIVE_PRESENTATION_NOT_FOUND As Integer = -2147188160

#End Region

#Region " プロパティ(COM関係) "
	''' <summary>開いているファイル群</summary>
	Private _files As Hashtable
	''' <summary>PowerPoint Presentations</summary>
	Private _presentations As PowerPoint.Presentations
	''' <summary>PowerPoint Application</summary>
	Private WithEvents _application As PowerPoint.Application
	''' <summary>アプリケーションの表示状態</summary>
	Private _isApplicationVisible As Boolean
	''' <summary>アプリケーション終了処理中のフラグ</summary>
	Private _isApplicationQuiting As Boolean = False
	''' <summary>マネージャによるクローズ処理中のフラグ</summary>
	Private _isClosingByManager As Boolean = False
	''' <summary>アプリケーションのウィンドウの位置-上端</summary>
	Private _top As Integer
	''' <summary>アプリケーションのウィンドウの位置-左端</summary>
	Private _left As Integer
	''' <summary>アプリケーションのウィンドウの幅</summary>
	Private _width As Integer
	''' <summary>アプリケーションのウィンドウの高さ</summary>
	Private _height As Integer
	''' <summary>アプリケーションのウィンドウの状態</summary>
	Private _windowsState As Windows.Forms.FormWindowState
	''' <summary>アプリケーションのウィンドウハンドル</summary>
	Private _hwnd As Integer = -1
#End Region

#Region " プロパティ "
	''' <summary>PowerPoint Application</summary>
	Public ReadOnly Property Application() As PowerPoint.Application
		Get
			' Created lazily, so any read after QuitInner has cleared the field starts a new
			' PowerPoint process; the geometry setters and Activate also go through here and can
			' start one.
			If Me._application Is Nothing Then
				Me._application = New PowerPoint.Application()
			End If
			Return Me._application
		End Get
	End Property

	Private ReadOnly Property Presentations() As PowerPoint.Presentations
		Get
			' Cached after the first read; QuitInner releases and clears it so the next read binds
			' to the current Application.
			If _presentations Is Nothing Then _presentations = Application.Presentations
			Return _presentations
		End Get
	End Property
#End Region

#Region " AbstractOfficeManager のプロパティをオーバーライドする "
	''' <summary>
	''' Version-specific ProgIDs reported to the base class: 15 for this manager, 16 for the 2016
	''' variant.
	''' </summary>
	Protected Overrides ReadOnly Property ApplicationProgID() As String
		Get
			Return "PowerPoint.Application.15"
		End Get
	End Property

	Protected Overrides ReadOnly Property Application2016ProgID() As String
		Get
			Return "PowerPoint.Application.16"
		End Get
	End Property

	Public Overrides ReadOnly Property ApplicationType() As ApplicationType
		Get
			Return ApplicationType.PowerPoint2013
		End Get
	End Property

	Public Overrides Property Top() As Integer
		Get
			Return Me._top
		End Get
		Set(ByVal value As Integer)
			' The field is written before the COM call, so the getter returns the requested value
			' even if the call fails; RPC_NOT_FOUND kills PowerPoint, and any other error is
			' swallowed.
			Try
				Me._top = value
				Me.Application.Top = value
			Catch ex As Exception
				If ex.HResult = RPC_NOT_FOUND Then
					ForceKill()
				End If
			End Try
		End Set
	End Property

	Public Overrides Property Left() As Integer
		Get
			Return Me._left
		End Get
		Set(ByVal value As Integer)
			Try
				Me._left = value
				Me.Application.Left = value
			Catch ex As Exception
				If ex.HResult = RPC_NOT_FOUND Then
					ForceKill()
				End If
			End Try
		End Set
	End Property

	Public Overrides Property Width() As Integer
		Get
			Return Me._width
		End Get
		Set(ByVal value As Integer)
			' Same store-then-push order and error handling as Top and Left.
			Try
				Me._width = value
				Me.Application.Width = Me._width
			Catch ex As Exception
				If ex.HResult = RPC_NOT_FOUND Then
					ForceKill()
				End If
			End Try
		End Set
	End Property

	Public Overrides Property Height() As Integer
		Get
			Return Me._height
		End Get
		Set(ByVal value As Integer)
			Try
				Me._height = value
				Me.Application.Height = Me._height
			Catch ex As Exception
				If ex.HResult = RPC_NOT_FOUND Then
					ForceKill()
				End If
			End Try
		End Set
	End Property

	Public Overrides Property WindowState() As Windows.Forms.FormWindowState
		Get
			Return Me._windowsState
		End Get
		Set(ByVal value As Windows.Forms.FormWindowState)
			Try
				Me._windowsState = value
				' Only these three FormWindowState values are mapped to PowerPoint states, but the
				' cached field takes any value.
				Select Case value
					Case Windows.Forms.FormWindowState.Normal
						Me.Application.WindowState = PowerPoint.PpWindowState.ppWindowNormal
					Case Windows.Forms.FormWindowState.Maximized
						Me.Application.WindowState = PowerPoint.PpWindowState.ppWindowMaximized
					Case Windows.Forms.FormWindowState.Minimized
						Me.Application.WindowState = PowerPoint.PpWindowState.ppWindowMinimized
				End Select
			Catch e As Exception
				If e.HResult = RPC_NOT_FOUND Then
					ForceKill()
				End If
			End Try
		End Set
	End Property

	Public Overrides ReadOnly Property HWnd() As Integer
		Get
			' -1 until OpenInner finds the window, and -1 again when GetHWnd fails; callers test
			' for -1 before using it as a handle.
			Return _hwnd
		End Get
	End Property

	Public Overrides ReadOnly Property TargetFile() As IO.FileInfo
		Get
			' Always Nothing; open presentations are looked up by path in _files instead.
			Return Nothing
		End Get
	End Property

	Public Overrides ReadOnly Property CanVerify() As Boolean
		Get
			Return True
		End Get
	End Property
#End Region

#Region " AbstractOfficeManager のメソッドをオーバーライドする "
	Protected Overrides Sub ChangeVisible(ByVal isVisible As Boolean)
		' With no application there is nothing to show or hide, and reading Me.Application here
		' would start one.
		If Me._application Is Nothing Then
			Return
		End If
		' Visibility is expressed as window state, restoring to normal or minimizing through the
		' WindowState setter and its error handling.
		If isVisible Then
			Me.WindowState = Windows.Forms.FormWindowState.Normal
		Else
			Me.WindowState = Windows.Forms.FormWindowState.Minimized
		End If
	End Sub

	Protected Overrides Sub OpenInner(ByVal filePath As String, ByVal isConfirm As Boolean)
		Dim presen As PowerPoint.Presentation
		Dim app As PowerPoint.Application
		Try
			Dim procId As Integer
			' Positional arguments of Presentations.Open: ReadOnly false, Untitled false,
			' WithWindow true.
			presen = Me.Presentations.Open(filePath, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue)
			app = presen.Application
			app.Visible = Microsoft.Office.Core.MsoTriState.msoTrue

			' HWnd here is the value stored by an earlier open, because it is refreshed only after
			' the file is registered below.
			Dim threadId As Integer = User32APIUtility.GetWindowThreadProcessId(New IntPtr(Me.HWnd), procId)
			Dim proc As Process = Process.GetProcessById(procId)
			proc.Dispose()

			User32APIUtility.SetForegroundWindow(New IntPtr(Me.HWnd))


			' Hashtable.Add throws on a duplicate key, so opening a path that is already tracked
			' fails here, after PowerPoint has opened it.
			If Me._files Is Nothing Then Me._files = New Hashtable
			Me._files.Add(filePath, presen)
			' The window handle is refreshed after every successful open by the caption search in
			' GetHWnd.
			Me._hwnd = Me.GetHWnd()
			User32APIUtility.UserForm_Initialize(New IntPtr(Me._hwnd))

		Catch ex As Exception
			' A COMException with FILE_NOT_FOUND becomes FileNotFoundException and any other
			' COMException is rethrown, so only non-COM exceptions reach the RPC_NOT_FOUND branch,
			' which kills PowerPoint without rethrowing.
			If TypeOf ex Is System.Runtime.InteropServices.COMException Then
				Dim comException As System.Runtime.InteropServices.COMException = DirectCast(ex, System.Runtime.InteropServices.COMException)
				Select Case comException.ErrorCode
					Case FILE_NOT_FOUND
						Throw New System.IO.FileNotFoundException()
					Case Else
						Throw
				End Select
			ElseIf ex.HResult = RPC_NOT_FOUND Then
				ForceKill()
			Else
				Throw
			End If
		End Try
	End Sub

	''' <summary>
	''' Only makes the application visible, creating it if needed; nothing is added to _files and
	''' HWnd is not refreshed.
	''' </summary>
	Protected Overrides Sub OpenWithOutFileInner()
		Try
			Me.Application.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
		Catch ex As Exception
			If TypeOf ex Is System.Runtime.InteropServices.COMException Then
				Dim comException As System.Runtime.InteropServices.COMException = DirectCast(ex, System.Runtime.InteropServices.COMException)
				Select Case comException.ErrorCode
					Case FILE_NOT_FOUND
						Throw New System.IO.FileNotFoundException()
					Case Else
						Throw
				End Select
			ElseIf ex.HResult = RPC_NOT_FOUND Then
				ForceKill()
			Else
				Throw
			End If
		End Try
	End Sub
	''' <summary>ファイルをクローズする</summary>
	Public Overrides Sub CloseAll()
		' Alerts are switched off before closing so that PowerPoint does not prompt during the
		' close.
		If Me._application IsNot Nothing Then
			If Not Me._application.DisplayAlerts = PowerPoint.PpAlertLevel.ppAlertsNone Then
				Me._application.DisplayAlerts = PowerPoint.PpAlertLevel.ppAlertsNone
			End If
		End If
		If Me._files IsNot Nothing Then

			' Keys are copied first because Close removes entries from _files, and a Hashtable
			' must not change while it is being enumerated.
			Dim keys As New List(Of String)

			Dim enumerator As IDictionaryEnumerator = Me._files.GetEnumerator()
			While enumerator.MoveNext()
				Dim entry As DictionaryEntry = enumerator.Current
				keys.Add(entry.Key)
			End While

			' Close
			For Each key As String In keys
				Me.Close(key)
			Next
		End If
	End Sub

	Public Overrides Sub Close(ByVal fileName As String)
		If Me._application IsNot Nothing Then
			If Not Me._application.DisplayAlerts = PowerPoint.PpAlertLevel.ppAlertsNone Then
				Me._application.DisplayAlerts = PowerPoint.PpAlertLevel.ppAlertsNone
			End If
		End If

		If Me._files Is Nothing Then Return
		' The Hashtable indexer gives Nothing for an unknown path, so closing a file that is not
		' tracked does nothing.
		Dim pres As PowerPoint.Presentation = DirectCast(Me._files(fileName), PowerPoint.Presentation)
		If pres Is Nothing Then Return

		' The flag lets the PresentationBeforeClose handler allow this close instead of cancelling
		' it; Finally resets it even if Close throws, and in that case the entry stays in _files.
		Me._isClosingByManager = True
		Try
			pres.Close()
		Finally
			Me._isClosingByManager = False
		End Try
		Me._files.Remove(fileName)
	End Sub

	Protected Overrides Sub SaveInner(ByVal fileName As String)
		If Me._files Is Nothing Then Return
		Dim pres = DirectCast(Me._files(fileName), PowerPoint.Presentation)
		If pres Is Nothing Then Return

		Try

			' When a window handle is known, a message with fixed parameters is sent synchronously
			' to the PowerPoint window before the save is attempted.
			If Not Me.HWnd = -1 Then
				Dim procId As Integer
				Dim threadId As Integer = User32APIUtility.GetWindowThreadProcessId(New IntPtr(Me.HWnd), procId)
				Dim proc As Process = Process.GetProcessById(procId)
				proc.Dispose()

				Dim Msg As UInt32 = 258UI
				Dim wpara As New IntPtr(27)
				User32APIUtility.SendMessage(New IntPtr(Me.HWnd), Msg, wpara, New IntPtr(0))
			End If

			' A presentation with a VB project is saved as a macro-enabled .pptm beside itself
			' under the same base name, for example C:\work\deck.pptx becomes C:\work\deck.pptm;
			' any other presentation is saved in place.
			If pres.HasVBProject Then
				Dim dirPath = IO.Path.GetDirectoryName(pres.FullName)
				Dim baseFileName = IO.Path.GetFileNameWithoutExtension(pres.FullName)
				Dim ext = ".pptm"

				Dim filePath As String = IO.Path.Combine(dirPath, baseFileName & ext)

				Try
					' Only the dialog-active error from SaveAs or Save is swallowed here; any
					' other error reaches the outer handler.
					pres.SaveAs(filePath,
							PowerPoint.PpSaveAsFileType.ppSaveAsOpenXMLPresentationMacroEnabled,
							Microsoft.Office.Core.MsoTriState.msoTriStateMixed)
				Catch ex As Exception
					If ex.HResult = CAN_NOT_OVERWRITE_SAVE_OR_ACTIVE_PRESENTATION_NOT_FOUND Then
						'ダイアログがアクティブでありプロパティにアクセスできない
					Else
						Throw
					End If
				End Try

			Else
				Try
					pres.Save()
				Catch ex As Exception
					If ex.HResult = CAN_NOT_OVERWRITE_SAVE_OR_ACTIVE_PRESENTATION_NOT_FOUND Then
						'ダイアログがアクティブでありプロパティにアクセスできない
					Else
						Throw
					End If
				End Try
			End If

		Catch ex As Exception
			' RPC_NOT_FOUND kills PowerPoint. A missing presentation, a rejected call or a save
			' blocked by a dialog returns without raising. Any other error is shown in a message
			' box and rethrown.
			If ex.HResult = RPC_NOT_FOUND Then
				ForceKill()
				Return
			End If
			If ex.HResult = PRESENTATION_NOT_FOUND Then
				Return
			End If

			If ex.HResult = RPC_E_CALL_REJECTED Then
				Return
			End If

			If ex.HResult = CAN_NOT_SAVE_BY_DIALOG Then
				Return
			End If

			Windows.Forms.MessageBox.Show(ex.ToString)
			Throw
		End Try
	End Sub

	Protected Overrides Function SaveWithOutFileInner() As List(Of IO.FileInfo)
		' Always throws, because this manager does not support saving without a file.
		Throw New Exception("SaveWithOutFileInner:本メソッドはPowerPoint15では未対応です。")
	End Function

	''' <summary>プロセスを終了する</summary>
	Protected Overrides Sub QuitInner()
		'終了処理中関連
		_isApplicationQuiting = True

		'確認ダイアログ抑止
		Windows.Forms.Clipboard.Clear()
		Try
			If Me._application IsNot Nothing Then
				If Not Me._application.DisplayAlerts = PowerPoint.PpAlertLevel.ppAlertsNone Then
					Me._application.DisplayAlerts = PowerPoint.PpAlertLevel.ppAlertsNone
				End If
			End If
		Catch ex As Exception
			' If the server is already gone, the method returns here and skips the releases, the
			' quit sequence and its Finally below.
			If ex.HResult = RPC_NOT_FOUND Then Return
		End Try

		'ファイルを解放する
		If Me._files IsNot Nothing Then
			' The RCW of each tracked presentation is fully released before the table is dropped;
			' the presentations are not closed first.
			Dim enumerator As IDictionaryEnumerator = Me._files.GetEnumerator()
			While enumerator.MoveNext()
				Dim entry As DictionaryEntry = enumerator.Current
				ComObjectRelease(entry.Value)
			End While
			Me._files = Nothing
		End If
		ComObjectRelease(Me._presentations)
		Me._presentations = Nothing

		Try
			If Me._application IsNot Nothing Then
				' The quit-and-verify sequence runs only while _isApplicationVisible is False;
				' otherwise only the Finally releases the application reference.
				If Me._isApplicationVisible = False Then
					LogUtility.WriteEntry(System.Reflection.MethodBase.GetCurrentMethod, "終了処理を開始", TraceEventType.Information)
					Try
						' Errors from Quit are ignored; the check below decides whether the
						' process actually ended.
						Me._application.Quit()
					Catch ex As Exception
					End Try

					Dim isEnsure As Boolean = False
					' The body runs once. If Office is still running it sleeps 200 ms and leaves
					' isEnsure False, which leads to ForceQuit; an exception from the check is
					' taken to mean the server is gone.
					For i As Integer = 1 To 1
						Try
							If Not OfficeManagerFactory.IsAlreadyRunOfficeApplication() Then
								LogUtility.WriteEntry(System.Reflection.MethodBase.GetCurrentMethod, "POWERPNT.EXEプロセスが無くなったことを確認", TraceEventType.Information)
								isEnsure = True
								Exit For
							Else
								Threading.Thread.Sleep(200)
							End If
						Catch ex As Exception
							LogUtility.WriteEntry(System.Reflection.MethodBase.GetCurrentMethod, "RPCサーバ接続不能を確認", TraceEventType.Information)
							isEnsure = True
							Exit For
						End Try
					Next

					If Not isEnsure Then
						ForceQuit()
					End If

				End If
			End If
		Catch ex As Exception
			If ex.HResult = RPC_NOT_FOUND Then
				ForceKill()
			Else
				Windows.Forms.MessageBox.Show(ex.ToString)
			End If
		Finally
			' Runs on every path after the early return above, so the application reference is
			' released and cleared even when quitting failed.
			ComObjectRelease(Me._application)
			Me._application = Nothing
			_isApplicationQuiting = False
		End Try
		GC.Collect()
		LogUtility.WriteEntry(System.Reflection.MethodBase.GetCurrentMethod, "GC.Collect完了", TraceEventType.Information)
	End Sub

	Public Overrides Function CompleteQuit() As Boolean
		' Returns True whatever Quit did.
		Me.Quit()
		Return True
	End Function

	''' <summary>
	''' Acts on every process named POWERPNT, not only one started by this manager. With hasWait it
	''' asks each main window to close and kills the process if it has not exited within 15 seconds;
	''' without it, it kills at once. A Win32Exception ends the loop for the remaining processes.
	''' </summary>
	Private Sub ForceQuit(Optional hasWait As Boolean = True)
		Try
			LogUtility.WriteEntry(System.Reflection.MethodBase.GetCurrentMethod, "Force Quit Start", TraceEventType.Information)
			GC.Collect() '予防線
			Dim processes = Process.GetProcessesByName("POWERPNT")
			For Each targetProcess In processes
				If hasWait Then
					targetProcess.CloseMainWindow()
					targetProcess.WaitForExit(15000)
					' プロセスがまだ存在しているなら強制終了
					If Not targetProcess.HasExited Then
						LogUtility.WriteEntry(System.Reflection.MethodBase.GetCurrentMethod, String.Format("PowerPoint 2013 終了処理:プロセスが存在しているため、process.Killを開始 ProcId:{0}", targetProcess.Id), TraceEventType.Information)
						targetProcess.Kill()
					End If
				Else
					LogUtility.WriteEntry(System.Reflection.MethodBase.GetCurrentMethod, String.Format("PowerPoint 2013 ForceKill:プロセスが存在しているため、process.Killを開始 ProcId:{0}", targetProcess.Id), TraceEventType.Information)
					targetProcess.Kill()
				End If
				targetProcess.Dispose()
			Next
			LogUtility.WriteEntry(System.Reflection.MethodBase.GetCurrentMethod, "Force Quit End", TraceEventType.Information)
		Catch ex As System.ComponentModel.Win32Exception
		End Try
	End Sub

	''' <summary>
	''' Kills without waiting, then notifies listeners through the base class.
	''' </summary>
	Friend Sub ForceKill()
		ForceQuit(False)
		Me.RaiseForceKilled()
	End Sub

	Public Overrides Sub BringToFront()
		Me.Application.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
		' HWnd is converted straight to IntPtr, so a value of -1 means no window was found.
		User32APIUtility.SetForegroundWindow(CType(Me.HWnd, IntPtr))
	End Sub
	''' <summary>アクティブにする</summary>
	Public Overrides Sub Activate()
		Try
			Me.Application.Activate()
		Catch ex As Exception
			If ex.HResult = RPC_NOT_FOUND Then
				ForceKill()
			End If
		End Try
	End Sub

	Public Sub ActivateSlideShow()
		' Slide-show windows are 1-based; with none running, nothing happens.
		If 0 < Me.Application.SlideShowWindows.Count Then
			Me.Application.SlideShowWindows(1).Activate()
		End If
	End Sub

	Public Shared Sub ComObjectRelease(ByRef comObject As Object)
		Try
			' ReleaseComObject returns the remaining count, so looping until it reaches 0 drops
			' every reference this RCW holds; Finally clears the caller's variable through ByRef
			' even if a release throws.
			If (comObject IsNot Nothing) AndAlso Marshal.IsComObject(comObject) Then
				Dim result As Integer
				Do
					' （使用終了した）RCWを解放
					result = Marshal.ReleaseComObject(comObject)
					' COMはComObjectRelease回数分の参照が内部で管理されている
				Loop While 0 < result
			End If
		Finally
			comObject = Nothing
		End Try
	End Sub

	Private Function GetHWnd() As Integer
		Try
			' Temporarily sets the application caption to a new GUID, looks for the top-level
			' window titled with it plus " - PowerPoint", then restores the caption. If no window
			' matches, FindWindow yields zero and 0 is returned; any exception, such as no active
			' window, returns -1.
			Dim actCaption As String = Me.Application.Caption
			Dim actWinCaption As String = Me.Application.ActiveWindow.Caption

			Dim guidName As String = Guid.NewGuid.ToString()
			Me.Application.Caption = guidName
			Dim nHdl As IntPtr = User32APIUtility.FindWindow(Nothing, guidName & " - PowerPoint")
			Me.Application.Caption = actCaption
			Return nHdl.ToInt32()
		Catch ex As Exception
			Return -1
		End Try
	End Function

	''' <summary>
	''' Unless Quit or Close is running, every PresentationBeforeClose event is cancelled. Quit sets the
	''' flag and clears it again in its Finally.
	''' </summary>
	Private Sub _application_DocumentBeforeClose(ByVal Pres As PowerPoint.Presentation, ByRef Cancel As Boolean) Handles _application.PresentationBeforeClose
		' 終了処理中は抑止ダイアログは表示させない
		If _isApplicationQuiting OrElse _isClosingByManager Then Return

		'User操作でファイルを閉じる場合はCancel
		Cancel = True
	End Sub

	'スライドショー開始
	Private Sub _application_SlideShowBegin(ByVal Wn As PowerPoint.SlideShowWindow) Handles _application.SlideShowBegin
		' The SlideShowWindow argument is not passed on; listeners get the manager as sender and
		' no event arguments, the same as for SlideShowEnd.
		RaiseEvent SlideShowBegin(Me, Nothing)
	End Sub

	'スライドショー修了
	Private Sub _application_SlideShowEnd(ByVal Pres As PowerPoint.Presentation) Handles _application.SlideShowEnd
		RaiseEvent SlideShowEnd(Me, Nothing)
	End Sub

	Protected Overrides Function IsAssociatedExtension(ByVal extension As String) As Boolean
		' Takes the command associated with the extension, isolates the executable path even when
		' it is quoted and contains spaces, and accepts it only when the file's major version is
		' 15.
		Dim executableFilePath = FindAssociatedExecutableFile(extension)

		If String.IsNullOrWhiteSpace(executableFilePath) Then
			Return False
		End If

		Dim executableFilePaths = executableFilePath.Split(" "c)
		If executableFilePaths.Length < 1 Then
			Return False
		End If

		Dim executableFilePathIndex = 0
		Dim executableFilePathItem = executableFilePaths(executableFilePathIndex)
		' Rejoins the space-split pieces while the first one opens a quote that is not yet closed.
		' For example, "C:\Program Files\App\X.EXE" /o splits into "C:\Program, Files\App\X.EXE"
		' and /o, and the first two are joined back with one space. Running out of pieces returns
		' False.
		Do While executableFilePathItem.StartsWith("""") AndAlso Not (executableFilePathItem.Length > 1 AndAlso executableFilePathItem.EndsWith(""""))
			executableFilePathIndex += 1
			If executableFilePaths.Length < executableFilePathIndex + 1 Then
				Return False
			End If
			'20140127 半角空白1つを追加して結合
			executableFilePathItem = executableFilePathItem & Space(1)
			executableFilePathItem = executableFilePathItem & executableFilePaths(executableFilePathIndex)

			If executableFilePathItem.EndsWith("""") Then
				Exit Do
			End If
		Loop
		' Outer quotes are trimmed; an unquoted command simply uses its first space-separated
		' token.
		executableFilePathItem = executableFilePathItem.Trim(""""c)
		Dim executableFile As New IO.FileInfo(executableFilePathItem)

		If Not executableFile.Exists Then
			Return False
		End If

		Dim versionInfo = FileVersionInfo.GetVersionInfo(executableFile.FullName)
		Return (versionInfo.FileMajorPart = 15)
	End Function

	''' <summary>Office アプリケーションにモーダルウィンドウが表示されているかを判定する</summary>
	Public Overrides Function HasModalWindow() As Boolean
		' Counts as modal when the handle belongs to a live process and the window is disabled; an
		' enabled window falls back to the caption check in HasNonModalWindow.
		If Not Me.HWnd = -1 Then
			Dim procId As Integer
			User32APIUtility.GetWindowThreadProcessId(New IntPtr(Me.HWnd), procId)
			If procId = 0 Then
				Return False
			Else
				Dim enabled As Boolean = User32APIUtility.IsWindowEnabled(New IntPtr(Me.HWnd))
				If Not enabled Then
					Return True
				End If

				Return Me.HasNonModalWindow()
			End If
		Else
			Return False
		End If
	End Function

#End Region

#Region " Non-Modal ウィンドウ "
	Protected Overrides Sub SetStatus(ByVal status As AbstractStatus)
		' The implicit conversion throws InvalidCastException when status is not a
		' PowerPoint15Status.
		Dim pp As PowerPoint15Status = status
	End Sub

	Protected Overrides Function NewDefaultStatus() As AbstractStatus
		' Uses the numeric constructor, which sets neither the manager nor the print options; only
		' the manager constructor captures print options.
		Dim newStatus As New PowerPoint15Status(100)
		Return newStatus
	End Function

	Protected Overloads Function HasNonModalWindow() As Boolean
		' Static lists are built on the first call and reused; each caption is checked with the
		' command list through the base overload, and the first match returns True.
		Static captions As New List(Of String) From {"bosa_sdm_msword", "NUIDialog"}
		Static commands As New List(Of String) From {"新しい行頭文字の定義"}

		For Each caption In captions
			If HasNonModalWindow(caption, commands) Then
				Return True
			End If
		Next

		Return False
	End Function

#End Region

#Region " パワーポイント固有のメソッド "
	''' <summary>事前ステータス情報</summary>
	Public Shadows ReadOnly Property LastStatus() As PowerPoint15Status
		Get
			' Shadows the base property to return the typed status; the conversion throws if the
			' base holds another AbstractStatus type.
			Return MyBase.LastStatus
		End Get
	End Property

	Public Class PowerPoint15Status
		Inherits AbstractStatus

		''' <summary>PowerPointマネージャ</summary>
		Private ReadOnly _manager As PowerPoint15Manager
		''' <summary>マクロ名</summary>
		Private _macroNames As New List(Of String)
		''' <summary>Pdf出力の印刷オプション </summary>
		Private _printOptions As PrintOptions
		''' <summary>コンストラクタ</summary>
		Public Sub New(zoomPercentage As Integer)
		End Sub

		''' <summary>
		''' Print options are captured once, at construction, so later changes in PowerPoint are not
		''' reflected.
		''' </summary>
		Public Sub New(manager As PowerPoint15Manager)
			_manager = manager
			Me.PrintOptions = Me.GetPrintOptions()
		End Sub

		''' <summary>Pdf出力の印刷オプション</summary>
		Public Property PrintOptions() As PrintOptions
			Get
				Return _printOptions
			End Get
			Friend Set(value As PrintOptions)
				_printOptions = value
			End Set
		End Property
		''' <summary>印刷オプションを取得する</summary>
		Private Function GetPrintOptions() As PrintOptions
			' Reading Application starts PowerPoint if it is not running; with no active
			' presentation the COM call throws and Nothing is returned.
			If _manager.Application Is Nothing Then
				Return Nothing
			End If
			Dim app As PowerPoint.Application = _manager.Application
			Try
				Return New PrintOptions(app.ActivePresentation.PrintOptions)
			Catch ex As Exception
				Return Nothing
			End Try
		End Function

		''' <summary>マクロ名</summary>
		Public Property MacroNames() As List(Of String)
			Get
				Return _macroNames
			End Get
			Friend Set(value As List(Of String))
				_macroNames = value
			End Set
		End Property

	End Class

	''' <summary>
	''' Copies each COM print setting into read-only fields, converting COM enums to the local enums
	''' by numeric value, so the snapshot can be read after the COM object is released.
	''' </summary>
	Public Class PrintOptions
		Public ReadOnly ActivePrinter As String
		Public ReadOnly Collate As MsoTriState
		Public ReadOnly FitToPage As MsoTriState
		Public ReadOnly FrameSlides As MsoTriState
		Public ReadOnly HandoutOrder As Integer
		Public ReadOnly HighQuality As MsoTriState
		Public ReadOnly NumberOfCopies As Integer
		Public ReadOnly OutputType As PpPrintOutputType
		Public ReadOnly PrintColorType As PpPrintColorType
		Public ReadOnly PrintComments As MsoTriState
		Public ReadOnly PrintFontsAsGraphics As MsoTriState
		Public ReadOnly PrintHiddenSlides As MsoTriState
		Public ReadOnly PrintInBackground As MsoTriState
		Public ReadOnly sectionIndex As Integer
		Public ReadOnly SlideShowName As String
		Public ReadOnly PrintRanges As PrintRanges
		Sub New(source As Microsoft.Office.Interop.PowerPoint.PrintOptions)
			Me.ActivePrinter = source.ActivePrinter
			Me.Collate = CType(source.Collate, MsoTriState)
			Me.FitToPage = CType(source.FitToPage, MsoTriState)
			Me.FrameSlides = CType(source.FrameSlides, MsoTriState)
			Me.HandoutOrder = CInt(source.HandoutOrder)
			Me.HighQuality = CType(source.HighQuality, MsoTriState)
			Me.NumberOfCopies = source.NumberOfCopies
			Me.OutputType = CType(source.OutputType, PpPrintOutputType)
			Me.PrintColorType = CType(source.PrintColorType, PpPrintColorType)
			Me.PrintComments = CType(source.PrintComments, MsoTriState)
			Me.PrintFontsAsGraphics = CType(source.PrintFontsAsGraphics, MsoTriState)
			Me.PrintHiddenSlides = CType(source.PrintHiddenSlides, MsoTriState)
			Me.PrintInBackground = CType(source.PrintInBackground, MsoTriState)
			Me.sectionIndex = source.sectionIndex
			Me.SlideShowName = source.SlideShowName
			Me.PrintRanges = New PrintRanges(source.Ranges)
		End Sub
	End Class

	Public Class PrintRanges
		Inherits List(Of PrintRange)
		''' <summary>
		''' Copies every COM print range, in order, into this plain list of start and end pairs.
		''' </summary>
		Sub New(source As Microsoft.Office.Interop.PowerPoint.PrintRanges)
			For Each item As Microsoft.Office.Interop.PowerPoint.PrintRange In source
				Add(New PrintRange(item))
			Next
		End Sub
	End Class
	Public Class PrintRange
		Public ReadOnly Start As Integer
		Public ReadOnly [End] As Integer
		Sub New(source As Microsoft.Office.Interop.PowerPoint.PrintRange)
			Me.Start = source.Start
			Me.End = source.End
		End Sub
	End Class

	''' <summary>
	''' Local copies of the Office enums with the same numeric values, so the CType conversions in
	''' PrintOptions keep each value.
	''' </summary>
	Public Enum MsoTriState
		msoTrue = -1
		msoFalse = 0
		msoCTrue = 1
		msoTriStateMixed = -2
		msoTriStateToggle = -3
	End Enum

	Public Enum PpPrintOutputType
		ppPrintOutputSlides = 1
		ppPrintOutputTwoSlideHandouts = 2
		ppPrintOutputThreeSlideHandouts = 3
		ppPrintOutputSixSlideHandouts = 4
		ppPrintOutputNotesPages = 5
		ppPrintOutputOutline = 6
		ppPrintOutputBuildSlides = 7
		ppPrintOutputFourSlideHandouts = 8
		ppPrintOutputNineSlideHandouts = 9
		ppPrintOutputOneSlideHandouts = 10
	End Enum

	Public Enum PpPrintColorType
		ppPrintColor = 1
		ppPrintBlackAndWhite = 2
		ppPrintPureBlackAndWhite = 3
	End Enum

	''' <summary>スライドショー開始時に発生するイベント</summary>
	Public Event SlideShowBegin(ByVal sender As Object, ByVal e As EventArgs)

	''' <summary>スライドショー終了時に発生するイベント</summary>
	Public Event SlideShowEnd(ByVal sender As Object, ByVal e As EventArgs)

#End Region

#Region " 抽象クラスが持つ変換用のメソッド "
	''' <summary>メディアデータパートで保持する動画を変換する</summary>
	''' <remarks>WMVとMP4のみをサポートしている</remarks>
	Public Function ConvertToMediaFile(clazz As System.Type, mediaDataPart As PowerPoint15Wrapper.OpenXml.Packaging.MediaDataPart) As IO.FileInfo
		' A media part without a package part yields Nothing.
		If mediaDataPart.PackagePart Is Nothing Then Return Nothing

		Using oriContentStream As IO.Stream = mediaDataPart.PackagePart.GetStream()

			' 動画ファイルとして保存する。
			Dim filePath As String = String.Empty
			' Content recognised as MP4 gets a .mp4 extension and anything else .wmv. The file is
			' named after the type, so a type named Clip gives Clip.mp4 in the work folder, and
			' FileMode.Create overwrites it on each call.
			If FileUtility.IsMp4File(oriContentStream) Then
				filePath = IO.Path.Combine(FileUtility.WorkPath.FullName, String.Format("{0}.mp4", clazz.Name))
			Else
				filePath = IO.Path.Combine(FileUtility.WorkPath.FullName, String.Format("{0}.wmv", clazz.Name))
			End If

			' 先ず、 streamからデータの読み込み。 
			Dim buffer As Byte() = New Byte(1024) {}
			Using embeddedStream As New IO.FileStream(filePath, IO.FileMode.Create)
				While True
					Dim reedLength As Integer = oriContentStream.Read(buffer, 0, buffer.Length)
					If reedLength <= 0 Then
						Exit While
					End If
					embeddedStream.Write(buffer, 0, reedLength)
				End While
			End Using

			Dim result As New IO.FileInfo(filePath)

			Return result
		End Using
	End Function
#End Region


End Class
