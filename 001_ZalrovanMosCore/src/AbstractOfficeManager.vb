Imports System.IO
Imports Microsoft.Win32

''' <summary>
''' Officeアプリケーションを操作するマネージャーの基底。公開の操作は各マネージャーの *Inner に委ねます。
''' </summary>
Public MustInherit Class AbstractOfficeManager
    Implements IDisposable

    ''' <summary>
    ''' アプリケーションの状態 (開いているオブジェクトなど)。各マネージャーが派生して中身を持ちます。
    ''' </summary>
    Public MustInherit Class AbstractStatus
    End Class

    ''' <summary>
    ''' Officeアプリケーションが強制終了されたとき発生します。
    ''' </summary>
    Public Event ForceKilled(sender As Object, e As EventArgs)

    ''' <summary>
    ''' Nothing until the first Quit, which is the only place that assigns it.
    ''' </summary>
    Private _lastStatus As AbstractStatus
    ''' <summary>
    ''' The Visible getter returns this cached value and does not ask the running application.
    ''' </summary>
    Private _isVisible As Boolean

#Region "各マネージャーが定めるもの"
    ''' <summary>
    ''' Looked up as a key under HKEY_CLASSES_ROOT by IsInstalledApplication.
    ''' </summary>
    Protected MustOverride ReadOnly Property ApplicationProgID As String
    ''' <summary>
    ''' Checked on its own by IsInstalled2016Application, with no extension check.
    ''' </summary>
    Protected MustOverride ReadOnly Property Application2016ProgID As String
    ''' <summary>
    ''' Chooses the extension that DefaultExtension passes to IsAssociatedExtension.
    ''' </summary>
    Public MustOverride ReadOnly Property ApplicationType As ApplicationType
    ''' <summary>ウィンドウの位置と大きさ (ポイント)</summary>
    Public MustOverride Property Top As Integer
    Public MustOverride Property Left As Integer
    Public MustOverride Property Width As Integer
    Public MustOverride Property Height As Integer
    Public MustOverride Property WindowState As FormWindowState
    ''' <summary>メインウィンドウのハンドル。取得できない場合は -1</summary>
    Public MustOverride ReadOnly Property HWnd As Integer
    Public MustOverride ReadOnly Property TargetFile As FileInfo
    ''' <summary>
    ''' Quit reads this to choose between capturing the current status and storing the default one.
    ''' </summary>
    Public MustOverride ReadOnly Property CanVerify As Boolean

    ''' <summary>
    ''' Called with True by the public Dispose, which then suppresses finalization.
    ''' </summary>
    Protected MustOverride Sub Dispose(disposing As Boolean)
    Protected MustOverride Sub ChangeVisible(isVisible As Boolean)
    ''' <summary>
    ''' Open calls this and then applies the default status to what it opened.
    ''' </summary>
    Protected MustOverride Sub OpenInner(filePath As String, isConfirm As Boolean)
    Protected MustOverride Sub OpenWithOutFileInner()
    Public MustOverride Sub CloseAll()
    Public MustOverride Sub Close(filePath As String)
    Protected MustOverride Sub SaveInner(fileName As String)
    Protected MustOverride Function SaveWithOutFileInner() As List(Of FileInfo)
    Public MustOverride Sub BringToFront()
    Public MustOverride Sub Activate()
    Protected MustOverride Function IsAssociatedExtension(extension As String) As Boolean
    Public MustOverride Function HasModalWindow() As Boolean
    ''' <summary>
    ''' Open applies the status from NewDefaultStatus through this right after opening a file.
    ''' </summary>
    Protected MustOverride Sub SetStatus(status As AbstractStatus)
    Protected MustOverride Function NewDefaultStatus() As AbstractStatus
#End Region

#Region "既定の動作を持つもの"
    ''' <summary>開いているファイルを閉じます。</summary>
    Protected Overridable Sub QuitInner()
        ' By default only the open files are closed and the application keeps running.
        CloseAll()
    End Sub

    ''' <summary>アプリケーションを完全に終了します。</summary>
    ''' <returns>正常終了した場合はTrue</returns>
    Public Overridable Function CompleteQuit() As Boolean
        ' Goes through Quit so LastStatus is recorded before closing; this default always reports
        ' True.
        Quit()
        Return True
    End Function

    ''' <summary>採点の前に必要な準備を行います。</summary>
    Public Overridable Sub SetupBeforeVerifing()
    End Sub

    ''' <summary>現在のアプリケーションの状態を取得します。</summary>
    Protected Overridable Function NewCurrentStatus() As AbstractStatus
        ' Unless a manager overrides this, LastStatus after Quit equals the default status even
        ' when CanVerify is True.
        Return NewDefaultStatus()
    End Function
#End Region

    Public Property Visible As Boolean
        Get
            Return _isVisible
        End Get
        Set(value As Boolean)
            ' The field is set before ChangeVisible, so the getter reports the new value even if
            ' ChangeVisible throws.
            _isVisible = value
            ChangeVisible(value)
        End Set
    End Property

    ''' <summary>最後に終了したときのアプリケーションの状態</summary>
    Public ReadOnly Property LastStatus As AbstractStatus
        Get
            Return _lastStatus
        End Get
    End Property

    ''' <summary>ファイルを開き、既定の状態にします。</summary>
    Public Sub Open(filePath As String, isConfirm As Boolean)
        ' The file is opened first so that the default status is applied to the newly opened file.
        OpenInner(filePath, isConfirm)
        SetStatus(NewDefaultStatus())
    End Sub

    ''' <summary>ファイルを開かずにアプリケーションを表示します。</summary>
    Public Sub OpenWithOutFile()
        OpenWithOutFileInner()
    End Sub

    Public Sub Save(fileName As String)
        SaveInner(fileName)
    End Sub

    ''' <summary>ファイル名を指定せずに保存します。</summary>
    ''' <returns>別の名前で保存したファイル</returns>
    Public Function SaveWithOutFile() As List(Of FileInfo)
        Return SaveWithOutFileInner()
    End Function

    ''' <summary>
    ''' 状態をLastStatusに残してから終了します。採点できる状態でなければ既定の状態を残すので、
    ''' 終了のためだけにアプリケーションを起動することはありません。
    ''' </summary>
    Public Sub Quit()
        ' The status is captured before QuitInner closes the files, while there is still something
        ' to read.
        If CanVerify Then
            _lastStatus = NewCurrentStatus()
        Else
            _lastStatus = NewDefaultStatus()
        End If
        QuitInner()
    End Sub

    ''' <summary>
    ''' VB only allows RaiseEvent inside the declaring class, so derived managers raise ForceKilled
    ''' through this.
    ''' </summary>
    Protected Sub RaiseForceKilled()
        RaiseEvent ForceKilled(Me, EventArgs.Empty)
    End Sub

#Region "インストール確認"
    ''' <summary>
    ''' 対象バージョン (2013) がインストールされているか。ProgIDが登録され、既定の拡張子が
    ''' バージョン15の実行ファイルに関連付けられている場合にTrue。
    ''' </summary>
    Public ReadOnly Property IsInstalledApplication As Boolean
        Get
            ' With AndAlso, the extension association is checked only when the ProgID is
            ' registered.
            Return IsRegisteredProgID(ApplicationProgID) AndAlso IsAssociatedExtension(DefaultExtension)
        End Get
    End Property

    ''' <summary>2016版のProgIDが登録されているか</summary>
    Public ReadOnly Property IsInstalled2016Application As Boolean
        Get
            Return IsRegisteredProgID(Application2016ProgID)
        End Get
    End Property

    Private ReadOnly Property DefaultExtension As String
        Get
            ' Access2013 and any other value fall to Case Else and get .accdb.
            Select Case ApplicationType
                Case ApplicationType.Word2013
                    Return ".docx"
                Case ApplicationType.Excel2013
                    Return ".xlsx"
                Case ApplicationType.PowerPoint2013
                    Return ".pptx"
                Case Else
                    Return ".accdb"
            End Select
        End Get
    End Property

    Private Shared Function IsRegisteredProgID(progID As String) As Boolean
        ' OpenSubKey returns Nothing when the key is absent, and Using skips Dispose for Nothing,
        ' so a missing ProgID simply yields False.
        Using key = Registry.ClassesRoot.OpenSubKey(progID)
            Return key IsNot Nothing
        End Using
    End Function

    ''' <summary>
    ''' 拡張子に関連付けられた開くコマンド (例: "C:\...\MSACCESS.EXE" "%1")。無い場合は空文字列。
    ''' </summary>
    Protected Shared Function FindAssociatedExecutableFile(extension As String) As String
        Return ResourcesForm.FindAssociatedCommand(extension)
    End Function
#End Region

    ''' <summary>
    ''' アプリケーションのプロセスに、指定クラスでいずれかのタイトルを持つウィンドウ
    ''' (メインウィンドウを無効にしないダイアログ) が表示されているか。
    ''' </summary>
    Protected Function HasNonModalWindow(windowClass As String, texts As List(Of String)) As Boolean
        ' The owning process id of the main window; each found dialog is compared against it.
        Dim officeProcessId As Integer
        User32APIUtility.GetWindowThreadProcessId(New IntPtr(HWnd), officeProcessId)
        For Each caption In texts
            ' FindWindow returns one matching top-level window per class and caption, or zero when
            ' there is none.
            Dim handle = User32APIUtility.FindWindow(windowClass, caption)
            If handle = IntPtr.Zero Then
                Continue For
            End If
            Dim windowProcessId As Integer
            User32APIUtility.GetWindowThreadProcessId(handle, windowProcessId)
            ' A window with the same class and title that belongs to another program is ignored.
            If windowProcessId = officeProcessId Then
                Return True
            End If
        Next
        ' Also the result when texts is empty.
        Return False
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        ' Dispose(True) has already released everything, so the finalizer has nothing left to do.
        GC.SuppressFinalize(Me)
    End Sub
End Class
