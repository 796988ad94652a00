' Lists a test's resources in a ListView with file icons and opens the chosen one on double-click
' or Enter. Setting ResourceDirectory rebuilds the list in a fixed order: an instructions entry,
' then result images, the current question file and visible .txt files. Each entry is paired in
' _listViewCommands with the delegate that opens it. Opening either raises an event for the host
' (instructions, images, question files) or starts an external process, which is tracked so
' CloseAllProcess can end it. For other Office files, the launch command is read from the
' file-type associations under HKEY_CLASSES_ROOT.
Imports System.IO

Public Class ResourcesForm : Implements ITileForm
    ''' <summary>
    ''' This is the next position in both ResourcesListView.Items and FileIconImageList. Entries add
    ''' one icon and one item together, so an item's ImageIndex is its position in the list.
    ''' </summary>
    Private _imageIndex As Integer = 0
    Private _firstLocation As Point
    Private _firstSize As Size
    ''' <summary>
    ''' Shadowed so that calls through ITileForm record the position given, which
    ''' InitializeFirstPositionAndSize later restores. Code that sets Location through a Form
    ''' reference reaches the base property and records nothing.
    ''' </summary>
    Public Shadows Property Location As Point Implements ITileForm.Location
        Get
            Return MyBase.Location
        End Get
        Set(value As Point)
            _firstLocation = value
            MyBase.Location = value
        End Set
    End Property
    Public Shadows Property Size As Size Implements ITileForm.Size
        Get
            Return MyBase.Size
        End Get
        Set(value As Size)
            _firstSize = value
            MyBase.Size = value
        End Set
    End Property
    ''' <summary>
    ''' Writes MyBase directly so that restoring does not overwrite the recorded first values.
    ''' Before any set through ITileForm, those values are the default zero Point and Size.
    ''' </summary>
    Public Sub InitializeFirstPositionAndSize() Implements ITileForm.InitializeFirstPositionAndSize
        MyBase.Location = _firstLocation
        MyBase.Size = _firstSize
    End Sub
    ''' <summary>
    ''' Setting this reloads the whole list immediately, and the reload reads TestContent, so
    ''' TestContent must be assigned first.
    ''' </summary>
    Property ResourceDirectory As DirectoryInfo
        Get
            Return _resourceDirectory
        End Get
        Set(value As DirectoryInfo)
            _resourceDirectory = value
            LoadResourceDirectory(value)
        End Set
    End Property
    Private _resourceDirectory As DirectoryInfo
    Private _childProcesses As New List(Of Process)
    Property TestContent As TestContent
    ''' <summary>
    ''' Maps each listed item to the action that opens it: OpenInstructions for the first item and
    ''' OpenFile for file entries. OpenListViewItem looks up the selected item here.
    ''' </summary>
    Private _listViewCommands As New Dictionary(Of ListViewItem, OpenItem)
    Private Delegate Sub OpenItem(item As ListViewItem)
    Sub New()
        MyBase.New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ApplyResources()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub
    Private Sub ApplyResources()
        Me.Text = AssemblyUtility.GetFormText(Me)
    End Sub

    ''' <summary>
    ''' Process.Start can return Nothing when no new process is started, hence the check. Running
    ''' processes are killed and given up to three seconds to exit. All are then disposed and the
    ''' list emptied, so a second call does nothing.
    ''' </summary>
    Public Sub CloseAllProcess()
        For Each process In _childProcesses
            If process Is Nothing Then Continue For
            If Not process.HasExited Then
                process.Kill()
                process.WaitForExit(3000)
            End If
            process.Dispose()
        Next
        _childProcesses.Clear()
    End Sub

    Private Sub InitializeListView()
        ResourcesListView.View = View.Details
        ResourcesListView.Columns.Add("名前", 300)
    End Sub
    Private Sub LoadResourceDirectory(resourceDirectory As DirectoryInfo)
        ' Items, icons, commands and the index are reset together so positions restart at zero.
        ' Example: instructions at 0, two result images at 1 and 2, the question file at 3, and
        ' the first .txt at 4.
        ResourcesListView.Items.Clear()
        FileIconImageList.Images.Clear()
        _listViewCommands.Clear()
        _imageIndex = 0
        Dim instructionsIcon = My.Resources.Instructions
        FileIconImageList.Images.Add(instructionsIcon.ToBitmap())
        Dim instructionsItem As New ListViewItem(AssemblyUtility.GetResourceText(ResourceNames.InstructionsForm_Text))
        ' The empty subitem mirrors file entries, which hold the full path in subitem 1.
        instructionsItem.SubItems.Add(String.Empty)
        ResourcesListView.Items.Add(instructionsItem)
        ResourcesListView.Items(_imageIndex).ImageIndex = _imageIndex
        _imageIndex += 1
        _listViewCommands.Add(instructionsItem, AddressOf OpenInstructions)
        ' Result images for the test row are listed only in Real mode.
        If Me.TestContent.TestMode = TestMode.Real Then
            For Each imageFile In FileUtility.GetResultImageFiles(Me.TestContent.TestRow)
                LoadResourceFile(imageFile, _imageIndex)
                _imageIndex += 1
            Next
        End If
        If Me.TestContent.CurrentQuestionFile IsNot Nothing Then
            LoadResourceFile(Me.TestContent.CurrentQuestionFile, _imageIndex)
            _imageIndex += 1
        End If
        'sampleファイルの取り込み
        For Each file In resourceDirectory.GetFiles()
            ' Hidden files are skipped, and of the rest only files whose extension is .txt are
            ' listed.
            If file.Exists AndAlso (file.Attributes And FileAttributes.Hidden) = FileAttributes.Hidden Then Continue For
            Select Case file.Extension
                Case ".txt"
                    LoadResourceFile(file, _imageIndex)
                    _imageIndex += 1
            End Select
        Next
    End Sub
    ''' <summary>リスト表示するファイルの登録</summary>
    ''' <param name="fileInfo">登録するファイル情報、nullの場合は処理終了</param>
    Sub LoadResourceFile(fileInfo As FileInfo)
        If fileInfo Is Nothing Then Exit Sub
        Dim fileIcon = Icon.ExtractAssociatedIcon(fileInfo.FullName)
        FileIconImageList.Images.Add(fileIcon.ToBitmap())

        Dim picturetem As New ListViewItem(fileInfo.Name)
        picturetem.SubItems.Add(fileInfo.FullName)
        ResourcesListView.Items.Add(picturetem)
        ResourcesListView.Items(_imageIndex).ImageIndex = _imageIndex
        _listViewCommands.Add(picturetem, AddressOf OpenFile)
        _imageIndex += 1

    End Sub
    ''' <summary>
    ''' The caller passes the index and advances _imageIndex afterwards. The index must equal the
    ''' current item count for the item's icon to match it.
    ''' </summary>
    Private Sub LoadResourceFile(fileInfo As FileInfo, imageIndex As Integer)
        If fileInfo Is Nothing Then Exit Sub
        Using fileIcon = Icon.ExtractAssociatedIcon(fileInfo.FullName)
            FileIconImageList.Images.Add(fileIcon.ToBitmap())
        End Using

        Dim picturetem As New ListViewItem(fileInfo.Name)
        picturetem.SubItems.Add(fileInfo.FullName)
        ResourcesListView.Items.Add(picturetem)
        ResourcesListView.Items(imageIndex).ImageIndex = imageIndex
        _listViewCommands.Add(picturetem, AddressOf OpenFile)

    End Sub

    Private Sub OpenListViewItem(control As ListView)
        ' Only the first selected item is opened, and items without a registered command are
        ' ignored.
        If control.SelectedItems.Count <= 0 Then Exit Sub
        Dim selectedItem = control.SelectedItems(0)
        If Not _listViewCommands.ContainsKey(selectedItem) Then Exit Sub
        _listViewCommands(selectedItem).Invoke(selectedItem)
    End Sub

    'あるファイルに関連付いているプログラムを実行する。
    Private Sub OpenFile(item As ListViewItem)
        ' The extension comes from the displayed name and the path from subitem 1, which
        ' LoadResourceFile fills with FullName. Extensions not listed below do nothing.
        Dim fileExt As String = System.IO.Path.GetExtension(item.Text) '.rtf or .txt とか取り出し
        If item.SubItems.Count <= 0 Then Exit Sub
        Dim fullName As String = item.SubItems(1).Text
        If String.IsNullOrEmpty(fullName) Then Exit Sub
        Select Case fileExt
            Case ".txt"
                OpenTextFile(fullName)
            Case ".png", ".gif", ".jpg", ".jpeg"
                '写真と課題ファイルはプレビューフォームで開かせる
                OpenSampleFile(fullName)
            ' Office files whose extension is in AssemblyUtility.QuestionExtensions go to the host
            ' through OfficeFileOpend. Others are launched from their registered shell command.
            Case ".xlsx", ".xlsm", ".docx", ".pptx", ".accdb", ".docm", ".pptm"
                '問題ファイルの拡張子なら問題資源クラスに任せる
                'それ以外はファイルを個別に読み込ませる
                If AssemblyUtility.QuestionExtensions.Contains(fileExt) Then
                    OpenOfficeFile(fullName)
                Else
                    OpenOfficeFileWithoutManager(fullName)
                End If
        End Select
    End Sub
    ''' <summary>
    ''' テキストファイルを新しいプロセスで開く
    ''' </summary>
    Private Sub OpenTextFile(fullName As String)
        If System.IO.File.Exists(fullName) Then
            ' The started process is tracked for CloseAllProcess, which skips a Nothing entry.
            _childProcesses.Add(System.Diagnostics.Process.Start(fullName))
        End If
    End Sub
    ''' <summary>
    ''' ファイル指定でofficeアプリケーションを開く
    ''' </summary>
    Private Sub OpenOfficeFileWithoutManager(fullName As String)
        If Not File.Exists(fullName) Then Exit Sub
        Try
            Dim command = FindAssociatedCommand(System.IO.Path.GetFileName(fullName))
            If String.IsNullOrEmpty(command) Then Exit Sub
            ' The registered command line is split on spaces and rebuilt. If it starts with a
            ' quote, tokens up to the one ending in a quote form the program path. For example,
            ' "C:\Program Files\App\app.exe" /n "%1" gives appName "C:\Program Files\App\app.exe"
            ' with quotes kept, and args /n "%1". Otherwise, the first token is the program and
            ' the rest are arguments.
            Dim commands = command.Split(" "c)
            Dim appName As String = String.Empty
            Dim args As String = String.Empty
            If commands(0).StartsWith("""") Then
                Dim isToken2nd As Boolean = False
                For Each token In commands
                    If isToken2nd Then
                        args += Space(1) + token
                    Else
                        appName += Space(1) + token
                        If token.EndsWith("""") Then isToken2nd = True
                    End If
                Next
                appName = appName.Trim()
                args = args.Trim()
            Else
                appName = commands(0)
                For index As Integer = 1 To commands.Count - 1
                    args += Space(1) + commands(index)
                Next
                args = args.Trim()
            End If
            ' The file path is quoted so that a path with spaces stays one argument. A file
            ' placeholder in the registered command is replaced by the path; otherwise it is appended.
            Dim quotedName As String = """" + fullName + """"
            ' "%1", "%L" and %L are all normalized to %1 first, so one replacement inserts the
            ' quoted path without doubled quotes. Continuing the example, args becomes /n followed
            ' by the quoted path.
            Dim placeholderArgs As String = args.Replace("""%1""", "%1").Replace("""%L""", "%1").Replace("%L", "%1")
            If placeholderArgs.Contains("%1") Then
                args = placeholderArgs.Replace("%1", quotedName)
            Else
                args += Space(1) + quotedName
            End If
            _childProcesses.Add(Process.Start(appName, args))
        Catch ex As Exception
            ' Any failure, such as the process not starting, is logged with this method's name and
            ' not rethrown.
            LogUtility.WriteException(ex, TraceEventType.Error, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    Private Sub OpenPictureFile(fullName As String)
        Dim rundllpath As String
        If System.IO.File.Exists(fullName) Then
            rundllpath = "c:\windows\System32\rundll32.exe"
            _childProcesses.Add(Process.Start(rundllpath, String.Format("C:\WINDOWS\System32\shimgvw.dll,ImageView_Fullscreen {0}", fullName)))
        End If
    End Sub
    ''' <summary>
    ''' The host handles these events; this form only reports which file, or the instructions, was
    ''' chosen.
    ''' </summary>
    Public Event OfficeFileOpend(fullName As String)
    Private Sub OpenOfficeFile(fullName As String)
        RaiseEvent OfficeFileOpend(fullName)
    End Sub
    Public Event InstructionsOpened()
    Private Sub OpenInstructions(item As ListViewItem)
        RaiseEvent InstructionsOpened()
    End Sub
    Public Event SampleImageOpend(fullName As String)
    Private Sub OpenSampleFile(fullName As String)
        RaiseEvent SampleImageOpend(fullName)
    End Sub

    Private Sub ResourcesForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        InitializeListView()
    End Sub

    Private Sub ResourcesForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' A close by the user is cancelled so the form and its list survive; closes for other
        ' reasons, such as application exit, proceed.
        If e.CloseReason = CloseReason.UserClosing Then e.Cancel = True
    End Sub

    Private Sub ResourcesListView_DoubleClick(sender As Object, e As EventArgs) Handles ResourcesListView.DoubleClick
        If Not TypeOf sender Is ListView Then Exit Sub
        OpenListViewItem(DirectCast(sender, ListView))
    End Sub

    Private Sub ResourcesListView_KeyDown(sender As Object, e As KeyEventArgs) Handles ResourcesListView.KeyDown
        ' Cast without a type check because this handler is attached only to ResourcesListView.
        If e.KeyCode = Keys.Enter Then OpenListViewItem(DirectCast(sender, ListView))
    End Sub

    ''' <summary>
    ''' 拡張子で登録されている関係に応じて実行コマンド名を返す
    ''' </summary>
    ''' <param name="fileName">ファイル名</param>
    ''' <param name="extra">必要なら設定("open","print"など)</param>
    ''' <returns>実行コマンド名</returns>
    Public Shared Function FindAssociatedCommand(fileName As String, extra As String) As String
        Dim fileExt As String
        fileExt = Path.GetExtension(fileName)
        'Extが取り出せない場合は空文字列を返す
        If fileExt.Length = 0 OrElse fileExt(0) <> "."c Then
            Return String.Empty
        End If

        'shell サブキーが存在するかチェック
        If ExistClassesRootKey(fileExt + "\shell") Then
            '実行コマンドを返す
            Return GetShellCommandFromClassesRoot(fileExt, extra)
        Else
            Dim fileType As String
            'キーの既定値を取得
            fileType = GetDefaultValueFromClassesRoot(fileExt)
            '既定値が空文字なら空文字列を返す
            If fileType.Length = 0 Then
                Return String.Empty
            End If
            '実行コマンドを返す
            Return GetShellCommandFromClassesRoot(fileType, extra)
        End If
    End Function
    Public Shared Function FindAssociatedCommand(fileName As String) As String
        ' The one-argument form always asks for the open verb.
        Return FindAssociatedCommand(fileName, "open")
    End Function
    ''' <summary>
    ''' レジストリキー HKEY_CLASSES_ROOT 下にキーが存在するかチェック
    ''' </summary>
    ''' <param name="keyName">キー名</param>
    Private Shared Function ExistClassesRootKey(keyName As String) As Boolean
        Dim regkey As Microsoft.Win32.RegistryKey

        'キーを開けるかチェック
        regkey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(keyName)
        If regkey Is Nothing Then
            'キーを開けない場合は存在しない
            Return False
        End If
        ' The key is opened only to test that it exists, and is closed right away.
        regkey.Close()
        Return True
    End Function
    ''' <summary>
    ''' レジストリキー HKEY_CLASSES_ROOT 下のキーの既定値(Default)の値を取得する
    ''' </summary>
    ''' <param name="keyName">キー名</param>
    ''' <returns>既定値が設定されていない場合は空文字列を返す</returns>
    Private Shared Function GetDefaultValueFromClassesRoot(keyName As String) As String
        Dim regKey As Microsoft.Win32.RegistryKey
        Dim value As String

        regKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(keyName)
        If regKey Is Nothing Then
            Return String.Empty
        End If
        ' GetValue with an empty name reads the key's default value; if that value is absent, the
        ' empty-string default is returned.
        value = DirectCast(regKey.GetValue(String.Empty, String.Empty), String)
        regKey.Close()
        Return value
    End Function
    Private Shared Function GetShellCommandFromClassesRoot(fileType As String, extra As String) As String
        Dim cmd As String
        Dim subKeyName As String

        ' An empty verb falls back to the first comma-separated entry of the shell key's default
        ' value, then to open. With extra empty and a shell default of "edit,open", edit is used.
        If extra.Length = 0 Then
            extra = GetDefaultValueFromClassesRoot(fileType + "\shell").Split(","c)(0)
            If extra.Length = 0 Then
                extra = "open"
            End If
        End If

        subKeyName = String.Format("{0}\shell\{1}\command", fileType, extra)
        ' The command is the default value of <type>\shell\<verb>\command, or empty if that key or
        ' value is absent.
        cmd = GetDefaultValueFromClassesRoot(subKeyName)
        Return cmd
    End Function
End Class
