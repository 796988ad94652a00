' Drives one Excel instance through COM automation on behalf of the shared office-manager base
' class. The Application property starts Excel on first use from the ProgID, and every other
' member reaches Excel through it or through the cached Workbooks collection. OpenInner records
' each opened Workbook in _files under the exact path string it was given, and Close, CloseAll and
' SaveInner look books up by that same key. SaveWithOutFileInner works on every workbook Excel has
' open, not only the tracked ones, and converts non-OpenXML books to .xlsx. Position, size and
' window-state setters keep a local copy and push the value to Excel at once.
Imports System.Drawing
Imports System.Runtime.CompilerServices
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Windows.Forms
Imports System.IO
Imports System.ComponentModel
Imports System.Runtime.InteropServices

Public Class Excel15Manager
    Inherits AbstractOfficeManager

#Region "Singleton"
    ''' <summary>
    ''' Lazily created single instance; the private constructor leaves Instance as the only way to
    ''' get one.
    ''' </summary>
    Private Shared _instance As Excel15Manager
    Public Shared ReadOnly Property Instance() As Excel15Manager
        Get
            If _instance Is Nothing Then
                _instance = New Excel15Manager()
            End If
            Return _instance
        End Get
    End Property

    Private Sub New()
    End Sub
#End Region

#Region " IDisposable Support "
    Private isDisposedValue As Boolean = False
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not Me.isDisposedValue Then
            If disposing Then
            End If
        End If
        Me.isDisposedValue = True
    End Sub
#End Region


#Region "Const Definitions"
    ''' <summary>
    ''' COM error codes; OpenInner compares them with COMException.ErrorCode, while the save methods
    ''' compare them with Exception.HResult.
    ''' </summary>
    Private Const FILE_NOT_FOUND As Integer = -2146827284
    Private Const RPC_NOT_FOUND As Integer = &H800706BA
    Private Const RPC_E_CALL_REJECTED As Integer = &H80010001
#End Region

#Region "Fields And Accessors"
    ''' <summary>
    ''' Maps the path string passed to OpenInner to its Workbook. It is created on the first
    ''' successful open and keyed case-sensitively, so "A.xlsx" and "a.xlsx" are separate entries.
    ''' </summary>
    Private _files As Hashtable
    Private _workbooks As Workbooks
    Private WithEvents _application As Microsoft.Office.Interop.Excel.Application
    Public ReadOnly Property Application() As Microsoft.Office.Interop.Excel.Application
        Get
            If _application Is Nothing Then
                ' Reading this property starts Excel if it is not running yet, so any member that
                ' touches Application, including the position setters, can launch the process.
                _application = CType(CreateObject(ApplicationProgID), Microsoft.Office.Interop.Excel.Application)
            End If
            Return _application
        End Get
    End Property
    Private ReadOnly Property Workbooks() As Workbooks
        Get
            If Me._workbooks Is Nothing Then
                ' Cached once; later calls reuse this collection instead of asking Excel again.
                Me._workbooks = Me.Application.Workbooks
            End If
            Return Me._workbooks
        End Get
    End Property

    ''' <summary>
    ''' アプリケーションの可視
    ''' </summary>
    ''' <remarks></remarks>
    Private _isApplicationVisible As Boolean
    Private _isApplicationQuiting As Boolean = False

    ''' <summary>
    ''' Hold the last values set through the properties below; the getters return these and never
    ''' read back from Excel, so they stay zero or Normal until first set.
    ''' </summary>
    Private _top As Integer
    Private _left As Integer
    Private _width As Integer
    Private _height As Integer
    Private _windowsState As System.Windows.Forms.FormWindowState

#End Region

    Protected Overrides ReadOnly Property ApplicationProgID() As String
        Get
            Return "Excel.Application.15"
        End Get
    End Property
    Protected Overrides ReadOnly Property Application2016ProgID() As String
        Get
            Return "Excel.Application.16"
        End Get
    End Property
    Public Overrides ReadOnly Property ApplicationType() As ApplicationType
        Get
            Return Core.ApplicationType.Excel2013
        End Get
    End Property
    Public Overrides Property Top() As Integer
        Get
            Return _top
        End Get
        Set(ByVal value As Integer)
            _top = value
            Application.Top = value
        End Set
    End Property
    Public Overrides Property Left() As Integer
        Get
            Return _left
        End Get
        Set(ByVal value As Integer)
            _left = value
            Application.Left = value
        End Set
    End Property
    Public Overrides Property Width() As Integer
        Get
            Return _width
        End Get
        Set(ByVal value As Integer)
            _width = value
            Application.Width = _width
        End Set
    End Property
    Public Overrides Property Height() As Integer
        Get
            Return _height
        End Get
        Set(ByVal value As Integer)
            _height = value
            Application.Height = _height
        End Set
    End Property
    Public Overrides Property WindowState() As System.Windows.Forms.FormWindowState
        Get
            Return _windowsState
        End Get
        Set(ByVal value As System.Windows.Forms.FormWindowState)
            _windowsState = value
            ' Each FormWindowState value has its own Excel equivalent.
            Select Case value
                Case FormWindowState.Normal
                    Me.Application.WindowState = XlWindowState.xlNormal
                Case System.Windows.Forms.FormWindowState.Maximized
                    Me.Application.WindowState = XlWindowState.xlMaximized
                Case System.Windows.Forms.FormWindowState.Minimized
                    Me.Application.WindowState = XlWindowState.xlMinimized
            End Select
        End Set
    End Property
    ''' <summary>
    ''' Wraps IgnoreRemoteRequests; False lets Excel answer DDE requests from other programs.
    ''' </summary>
    Protected Property IsIgnoreDDERequest() As Boolean
        Get
            Return Application.IgnoreRemoteRequests
        End Get
        Set(ByVal value As Boolean)
            Application.IgnoreRemoteRequests = value
        End Set
    End Property
    Protected Property IsDisplayedFormulaBar() As Boolean
        Get
            Return Application.DisplayFormulaBar
        End Get
        Set(ByVal value As Boolean)
            Application.DisplayFormulaBar = value
        End Set
    End Property
    Public Overrides ReadOnly Property HWnd() As Integer
        Get
            Return Me.Application.Hwnd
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
    ''' <summary>
    ''' Puts Excel back into a state where it accepts DDE requests and shows the formula bar.
    ''' </summary>
    Private Sub InitializeApplicationSettings()
        Me.IsIgnoreDDERequest = False
        Me.IsDisplayedFormulaBar = True
    End Sub


    Protected Overrides Sub ChangeVisible(ByVal isVisible As Boolean)
        ' Checks the field rather than the property so that hiding or showing never starts Excel
        ' just to change visibility.
        If _application Is Nothing Then
            Return
        End If
        _application.Visible = isVisible
    End Sub


    Protected Overrides Sub OpenInner(ByVal filePath As String, ByVal isConfirm As Boolean)
        Try
            ' Goes through the Workbooks property, which starts Excel if needed. Opening a path
            ' that is already a key makes Hashtable.Add throw ArgumentException, and that
            ' exception is rethrown unchanged by the Case Else branch.
            Dim wb As Workbook = Me.Workbooks.Open(filePath)
            If Me._files Is Nothing Then
                Me._files = New Hashtable()
            End If
            Me._files.Add(filePath, wb)
        Catch exp As Exception
            Select Case True
                Case TypeOf exp Is COMException
                    Select Case DirectCast(exp, COMException).ErrorCode
                        ' Only this COM code becomes a FileNotFoundException. The new exception
                        ' carries neither the path nor the original exception, and every other
                        ' error is rethrown as it was.
                        Case FILE_NOT_FOUND
                            Throw New FileNotFoundException
                        Case Else
                            Throw
                    End Select
                Case Else
                    Throw
            End Select
        End Try
    End Sub

    Protected Overrides Sub OpenWithOutFileInner()
        Try
            ' Making the application visible starts Excel with no workbook open.
            Me.Application.Visible = True
        Catch exp As Exception

            Select Case True
                Case TypeOf exp Is COMException
                    Select Case DirectCast(exp, COMException).ErrorCode
                        Case FILE_NOT_FOUND
                            Throw New FileNotFoundException
                        Case Else
                            Throw
                    End Select
                Case Else
                    Throw
            End Select
        End Try
    End Sub

    Public Overrides Sub CloseAll()
        Try
            ' Alerts are switched off so that closing books raises no save prompts. They are not
            ' switched back on here.
            If Me._application IsNot Nothing _
                AndAlso Me._application.DisplayAlerts Then
                Me._application.DisplayAlerts = False
            End If
        Catch exp As COMException
            '開いているファイル（_application）無しの場合
        End Try
        If Me._files IsNot Nothing Then
            ' Keys are copied out first because Close removes entries from _files, and changing a
            ' Hashtable while enumerating it makes the enumerator throw.
            Dim keys As New List(Of String)()
            Dim de As IDictionaryEnumerator = Me._files.GetEnumerator()
            While (de.MoveNext())
                Dim myEntry As DictionaryEntry = CType(de.Current, DictionaryEntry)
                keys.Add(CType(myEntry.Key, String))
            End While
            For Each key As String In keys
                Me.Close(key)
            Next
        End If
    End Sub
    Public Overrides Sub Close(filePath As String)
        Try
            If Me._application IsNot Nothing AndAlso Me._application.DisplayAlerts Then
                Me._application.DisplayAlerts = False
            End If
        Catch exp As COMException
            '開いているファイル（_application）無しの場合
        End Try
        If Me._files Is Nothing Then
            Return
        End If

        ' The Hashtable indexer yields Nothing for an unknown key, so a path that was never
        ' opened, or is already closed, returns here with no effect.
        Dim book As Workbook = CType(Me._files(filePath), Workbook)
        If book Is Nothing Then
            Return
        End If

        Try
            book.Close()
        Catch exp As COMException
            '開いているファイル（_application）無しの場合
        End Try
        ' Runs even when Close failed with a COMException, so the entry is dropped either way.
        Me._files.Remove(filePath)
    End Sub

    Protected Overrides Sub SaveInner(ByVal filePath As String)
        If Me._files Is Nothing Then
            Return
        End If
        Dim wb As Workbook = CType(Me._files(filePath), Workbook)
        If wb Is Nothing Then
            Return
        End If

        Try
            wb.Save()
        Catch exp As COMException When Me._application Is Nothing
            '開いているファイル（Application）無しの場合
        Catch exp As Exception
            ' A COMException is ignored above only when no application is attached. Exceptions
            ' carrying these two HResults are also ignored; anything else is shown to the user and rethrown.
            Select Case exp.HResult
                ' Both RPC codes end the save silently; other errors show the full exception text
                ' in a message box before they are rethrown.
                Case RPC_NOT_FOUND
                    '操作対象が既に存在しない場合（前のチェーンで閉じちゃった場合）はno-op
                    Return
                Case RPC_E_CALL_REJECTED
                    Return
                Case Else
                    MessageBox.Show(exp.ToString())
                    Throw
            End Select
        End Try
    End Sub

    Protected Overrides Function SaveWithOutFileInner() As List(Of System.IO.FileInfo)
        Dim ret As New List(Of System.IO.FileInfo)
        Try
            ' Keeps SaveAs from prompting, for example when the .xlsx target already exists.
            Me.Application.DisplayAlerts = False
            ' For example, data\report.xls is saved as data\report.xlsx in the same folder, and
            ' that new path is added to the result. Books already in .xlsx or .xlsm format are
            ' saved in place and not reported. A .csv book is converted as well.
            For Each book As Workbook In Me.Application.Workbooks
                If book.FileFormat = XlFileFormat.xlOpenXMLWorkbook _
                    OrElse book.FileFormat = XlFileFormat.xlOpenXMLWorkbookMacroEnabled Then
                    book.Save()
                Else
                    Dim fullName As String = book.FullName
                    Dim bareName As String = Path.GetFileNameWithoutExtension(fullName)
                    Dim extention As String = ".xlsx"
                    Dim dirName As String = Path.GetDirectoryName(fullName)
                    Dim changedPath = Path.Combine(dirName, bareName + extention)
                    book.SaveAs(changedPath, XlFileFormat.xlOpenXMLWorkbook, Type.Missing, Type.Missing, Type.Missing, Type.Missing, XlSaveAsAccessMode.xlNoChange, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing)
                    ret.Add(New System.IO.FileInfo(changedPath))
                End If
            Next
            ' Alerts are switched back on here and in the Case Else branch; the no-op returns keep
            ' the value that was set above.
            Me.Application.DisplayAlerts = True
            Return ret
        Catch exp As COMException When Me._application Is Nothing
            '開いているファイル（Application）無しの場合はNo-Op
            Return ret
        Catch exp As Exception
            Select Case exp.HResult
                Case RPC_NOT_FOUND
                    '操作対象が既に存在しない場合（途中で閉じられた場合）はno-op
                    Return ret
                Case RPC_E_CALL_REJECTED
                    Return ret
                Case Else
                    Me.Application.DisplayAlerts = True
                    MessageBox.Show(exp.ToString())
                    Throw
            End Select
        End Try
    End Function

    ''' <summary>
    ''' Finds the process that owns Excel's main window and kills it, then waits for it to exit. A
    ''' Win32Exception from these steps is swallowed.
    ''' </summary>
    Private Sub ForceQuit()
        Try
            GC.Collect()
            Dim pid As Integer
            User32APIUtility.GetWindowThreadProcessId(New IntPtr(Me.HWnd), pid)
            Dim p As Process = Process.GetProcessById(pid)
            p.Kill()
            p.WaitForExit()
            p.Dispose()
        Catch exp As Win32Exception
            '無視
        End Try
    End Sub

    Public Overrides Sub BringToFront()
        Me.Application.Visible = True
        ' A minimized window is restored first; otherwise it would stay minimized after
        ' SetForegroundWindow.
        If Me.Application.WindowState = XlWindowState.xlMinimized Then
            Me.Application.WindowState = XlWindowState.xlNormal
        End If
        User32APIUtility.SetForegroundWindow(New IntPtr(Me.HWnd))
    End Sub

    Public Overrides Sub Activate()

    End Sub


    ''' <summary>
    ''' COMオブジェクトをアンロードする
    ''' </summary>
    ''' <param name="comObject">COMオブジェクトへの参照</param>
    Public Shared Sub ComObjectRelease(ByRef comObject As Object)
        Try
            If comObject Is Nothing Then
                Return
            End If
            If Not Marshal.IsComObject(comObject) Then
                Return
            End If
            Dim result As Integer
            Do
                result = Marshal.ReleaseComObject(comObject)
            Loop While result > 0
        Finally
            comObject = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' When this runs and no quit is in progress, it tells the user that closing is not allowed and
    ''' sets the ByRef Cancel flag, which keeps the workbook open.
    ''' </summary>
    Private Sub _application_WorkbookBeforeClose(ByVal Wb As Workbook, ByRef Cancel As Boolean)
        '終了中なら、そのまま
        If Me._isApplicationQuiting Then
            Return
        End If

        MessageBox.Show(My.Resources.MessageAbortOfficeExit, AssemblyUtility.GetApplicationName(Nothing), MessageBoxButtons.OK, MessageBoxIcon.Information, _
                             MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Cancel = True
    End Sub

    Protected Overrides Function IsAssociatedExtension([extension] As String) As Boolean
        Dim path As String = AbstractOfficeManager.FindAssociatedExecutableFile(extension)
        If String.IsNullOrWhiteSpace(path) Then
            Return False
        End If

        ' The associated command line is split on spaces. For example, "C:\Program
        ' Files\App\app.exe" /dde gives three tokens. The loop below joins tokens back together
        ' from an opening quote to the token that ends with a quote, which here produces
        ' "C:\Program Files\App\app.exe". A command without quotes keeps only its first token.
        Dim pathElements() As String = path.Split(" "c)
        If pathElements.Length < 1 Then
            Return False
        End If

        Dim index As Integer = 0
        Dim exePath As String = pathElements(index)

        While exePath.StartsWith("""") AndAlso Not (exePath.Length > 1 AndAlso exePath.EndsWith(""""))
            index += 1 '' “ " ” を検出したら1トークン読み飛ばす
            ' The opening quote was never closed, so no usable path exists.
            If pathElements.Length < (index + 1) Then
                Return False
            End If
            exePath += Space(1) + pathElements(index)
            If exePath.EndsWith("""") Then
                Exit While
            End If
        End While
        exePath = exePath.Trim(""""c)

        Dim exeFile As New FileInfo(exePath)
        If Not exeFile.Exists Then
            Return False
        End If
        Dim info = System.Diagnostics.FileVersionInfo.GetVersionInfo(exeFile.FullName)
        ' Only a file major version of exactly 15 counts as associated.
        Return (info.FileMajorPart = 15)
    End Function

    Public Overrides Function HasModalWindow() As Boolean
        Try
            ' A disabled main window is taken to mean that a modal dialog is open. Any exception,
            ' including failure to reach Excel, gives False.
            If Me.HWnd <> -1 Then
                Dim enable = User32APIUtility.IsWindowEnabled(New IntPtr(Me.HWnd))
                Return Not enable
            End If
        Catch exp As Exception

        End Try
        Return False
    End Function

    ''' <summary>
    ''' Status object for this manager; the constructor creates the macro-name list, so it is not
    ''' Nothing unless code inside the assembly replaces it.
    ''' </summary>
    Public Class Excel15Status
        Inherits AbstractOfficeManager.AbstractStatus

        Public Sub New()
            Me._macroNames = New List(Of String)
        End Sub

        Private _macroNames As List(Of String)
        Public Property WorkBookMacroNames() As Collections.Generic.List(Of String)
            Get
                Return _macroNames
            End Get
            Friend Set(ByVal value As Collections.Generic.List(Of String))
                _macroNames = value
            End Set
        End Property
    End Class

    Public Shadows ReadOnly Property LastStatus() As Excel15Status
        Get
            ' Casts whatever status the base class holds. Nothing stays Nothing, and a status of a
            ' different type makes CType throw InvalidCastException.
            Return CType((MyBase.LastStatus), Excel15Status)
        End Get
    End Property

    Protected Overrides Sub SetStatus(ByVal status As AbstractOfficeManager.AbstractStatus)

    End Sub

    Protected Overrides Function NewDefaultStatus() As AbstractOfficeManager.AbstractStatus
        Return Nothing
    End Function

End Class
