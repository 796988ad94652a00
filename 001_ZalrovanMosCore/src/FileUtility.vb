Imports System.IO
Imports System.Reflection
Imports System.Text

''' <summary>
''' プログラムのデータ、作業フォルダ、成績データ、マイドキュメントのファイル操作。
''' </summary>
''' <remarks>
''' プログラムのデータ: 実行ファイルのフォルダの Data (MosDataSet.xml、Questions、Resources、ResultImages、
''' AnswerMethod.xslt、Attention.txt)。作業フォルダ: LocalApplicationData\&lt;コースの名前空間&gt;\Work
''' (例: Zalrovan\Mos\Access2013\Work)。成績データ: 設定の保存先、無ければ ApplicationData\&lt;コースの名前空間&gt; の TestResult.xml。
''' </remarks>
Public Class FileUtility
    Private Const DataFolderName As String = "Data"
    Private Const QuestionsFolderName As String = "Questions"
    Private Const ResourcesFolderName As String = "Resources"
    Private Const ResultImagesFolderName As String = "ResultImages"
    Private Const ResultDataFileName As String = "TestResult.xml"
    ''' <summary>
    ''' RemoveAllInWork keeps the one work-folder file whose name equals this exactly (ordinal,
    ''' case-sensitive).
    ''' </summary>
    Friend Const LogFileName As String = "Zalrovan.Mos.log"
    ''' <summary>
    ''' Used as the search pattern both in the Office UI folder and in its backup folder.
    ''' </summary>
    Private Const OfficeUiFilePattern As String = "*.officeUI"

    ''' <summary>保存し直したときにOfficeが元のファイルの横に書くファイルの拡張子 (優先順)</summary>
    Private Shared ReadOnly SavedVariantExtensions As String() = {".docm", ".pptm", ".xlsm", ".xlsx"}

#Region "フォルダ"
    ''' <summary>コースの名前空間をフォルダにしたもの (例: Zalrovan\Mos\Access2013)</summary>
    Private Shared ReadOnly Property ApplicationFolderName As String
        Get
            ' Splits the namespace on dots and joins the parts as folders, e.g.
            ' "Zalrovan.Mos.Access2013" becomes Zalrovan\Mos\Access2013.
            Return Path.Combine(AssemblyUtility.GetNamespace().Split("."c))
        End Get
    End Property

    Private Shared ReadOnly Property DataPath As String
        Get
            ' The application domain's base directory, i.e. the program's folder.
            Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, DataFolderName)
        End Get
    End Property

    Private Shared ReadOnly Property MyDocumentPath As String
        Get
            Return Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        End Get
    End Property

    ''' <summary>作業フォルダ (問題文・操作手順のHTML、更新情報、ログ)。無ければ作ります。</summary>
    Public Shared ReadOnly Property WorkPath As DirectoryInfo
        Get
            ' CreateDirectory creates every missing level and returns an existing folder without
            ' error, so each read makes sure the folder exists.
            Return Directory.CreateDirectory(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), ApplicationFolderName, "Work"))
        End Get
    End Property

    ''' <summary>問題のリソースファイルを展開するフォルダ (作業フォルダの中)</summary>
    Public Shared ReadOnly Property ResourcePath As DirectoryInfo
        Get
            Return Directory.CreateDirectory(Path.Combine(WorkPath.FullName, ResourcesFolderName))
        End Get
    End Property

    ''' <summary>完成例の画像のフォルダ (Test{Sort} ごとのサブフォルダを持ちます)</summary>
    Public Shared ReadOnly Property ResultImagesPath As DirectoryInfo
        Get
            ' Unlike WorkPath, this folder is not created; GetResultImageFiles checks that it
            ' exists.
            Return New DirectoryInfo(Path.Combine(DataPath, ResultImagesFolderName))
        End Get
    End Property

    ''' <summary>成績データのファイルのパス。フォルダが無ければ作ります。</summary>
    Public Shared ReadOnly Property ResultDataPath As String
        Get
            Dim folder As String = SettingUtility.Instance.ResultDatSavePath
            ' A blank or whitespace-only setting falls back to ApplicationData plus the namespace
            ' folders.
            If String.IsNullOrWhiteSpace(folder) Then
                folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), ApplicationFolderName)
            End If
            ' Creating the folder here means callers can write the result file without checking.
            Directory.CreateDirectory(folder)
            Return Path.Combine(folder, ResultDataFileName)
        End Get
    End Property

    ''' <summary>拡張子のファイルを書き出す既定のフォルダ (Officeの既定の保存先であるマイドキュメント)</summary>
    Public Shared Function GetDocumentDirectory(extension As String) As DirectoryInfo
        ' The extension is not used; every extension maps to My Documents.
        Return New DirectoryInfo(MyDocumentPath)
    End Function
#End Region

#Region "ファイルの場所"
    ''' <summary>プログラムのデータフォルダにあるファイル</summary>
    Public Shared Function GetSourceFileInfo(name As String) As FileInfo
        ' The name is resolved against the Data folder only, so a relative name with subfolders
        ' also works.
        Return New FileInfo(Path.Combine(DataPath, name))
    End Function

    ''' <summary>利用上の注意点</summary>
    Public Shared Function GetAttensionFileInfo() As FileInfo
        Return GetSourceFileInfo("Attention.txt")
    End Function

    Public Shared Function GetInstructionsFileInfo() As FileInfo
        Return New FileInfo(Path.Combine(WorkPath.FullName, "Instructions.html"))
    End Function

    Public Shared Function GetAnswerMethodFileInfo() As FileInfo
        Return New FileInfo(Path.Combine(WorkPath.FullName, "AnswerMethod.html"))
    End Function

    Public Shared Function GetResultImagesFileInfo() As FileInfo
        Return New FileInfo(Path.Combine(WorkPath.FullName, "ResultImages.html"))
    End Function

    ''' <summary>
    ''' 練習モードの問題ファイル。QuestionFileNameFormat ({0}=テストのSort、{1}=問題番号2桁) のうち、
    ''' 最初に存在するもの (カンマ区切りで複数可)。どれも無ければ最初のもの。
    ''' </summary>
    Public Shared Function GetQuestionFileInfo(question As MosDataSet.QuestionRow) As FileInfo
        Dim files As New List(Of FileInfo)
        ' Each comma-separated format gets {0} = the test's Sort and {1} = the question number
        ' padded to two digits. For Sort 2 and question 5, {1} is "05".
        For Each nameFormat In AssemblyUtility.GetResourceText(ResourceNames.QuestionFileNameFormat).Split(","c)
            files.Add(New FileInfo(Path.Combine(DataPath, QuestionsFolderName, String.Format(nameFormat, question.TestRow.Sort, question.Number.ToString("00")))))
        Next
        ' When no candidate exists the first one is returned, so callers always get a FileInfo
        ' whose Exists may be False.
        Return If(files.FirstOrDefault(Function(f) f.Exists), files(0))
    End Function

    ''' <summary>本番モードのテストファイル</summary>
    Public Shared Function GetTestFileInfo(test As MosDataSet.TestRow) As FileInfo
        Return New FileInfo(Path.Combine(DataPath, QuestionsFolderName, test.RealModeFileName))
    End Function

    ''' <summary>問題のリソースファイル (zip)。問題によっては存在しません。</summary>
    Public Shared Function GetResourceFileInfo(question As MosDataSet.QuestionRow) As FileInfo
        ' For Sort 3 and question 7 the name is "3_07.zip".
        Return New FileInfo(Path.Combine(DataPath, ResourcesFolderName, String.Format("{0}_{1}.zip", question.TestRow.Sort, question.Number.ToString("00"))))
    End Function

    ''' <summary>
    ''' 最後に保存された解答ファイル (成績データのフォルダにある最新の結果ファイル)。無い場合は存在しないファイル。
    ''' </summary>
    Public Shared Function GetLastAnswerFileInfo(question As MosDataSet.QuestionRow) As FileInfo
        Dim folder As New DirectoryInfo(Path.GetDirectoryName(ResultDataPath))
        ' The result file format with "*" and an empty string becomes a search pattern; the last
        ' file in name order is taken as the newest.
        Dim last = folder.GetFiles(String.Format(My.Resources.ResultFileNameFormat, "*", String.Empty)).OrderBy(Function(f) f.Name).LastOrDefault()
        ' The fallback formats the name with two empty strings, giving a path that may not exist.
        Return If(last, New FileInfo(Path.Combine(folder.FullName, String.Format(My.Resources.ResultFileNameFormat, String.Empty, String.Empty))))
    End Function

    ''' <summary>
    ''' 実際に保存されたファイル。Officeが元のファイルの横に別の形式 (.docm、.pptm、.xlsm、.xlsx) で
    ''' 保存していればそれを、無ければ元のファイルを返します。
    ''' </summary>
    Public Shared Function GetFileInfoPriorityOne(file As FileInfo) As FileInfo
        If file Is Nothing Then
            ' A Nothing input gives a Nothing result, so callers may pass the current file before
            ' one is chosen.
            Return Nothing
        End If
        ' Extensions are tried in array order, and the first one that exists wins.
        For Each extension In SavedVariantExtensions
            Dim savedFile As New FileInfo(Path.ChangeExtension(file.FullName, extension))
            ' A variant that is the input file itself is skipped, ignoring case. For Book.xlsx,
            ' the .xlsx candidate is skipped, and Book.xlsm is returned if it exists; otherwise
            ' Book.xlsx is returned.
            If savedFile.Exists AndAlso Not savedFile.FullName.Equals(file.FullName, StringComparison.OrdinalIgnoreCase) Then
                Return savedFile
            End If
        Next
        Return file
    End Function

    ''' <summary>テストの完成例の画像 (名前順)</summary>
    Public Shared Function GetResultImageFiles(test As MosDataSet.TestRow) As List(Of FileInfo)
        ' The subfolder name is "Test" plus the Sort value, e.g. Test3.
        Dim folder As New DirectoryInfo(Path.Combine(ResultImagesPath.FullName, "Test" & test.Sort))
        If Not folder.Exists Then
            Return New List(Of FileInfo)
        End If
        ' Sorted by file name, which fixes the order in which the images are shown.
        Return folder.GetFiles().OrderBy(Function(f) f.Name).ToList()
    End Function
#End Region

#Region "マイドキュメント"
    ''' <summary>ファイルをマイドキュメントに上書きで複製します。</summary>
    ''' <returns>複製したファイル</returns>
    Public Shared Function CopyToMyDocument(file As FileInfo) As FileInfo
        ' Overwrites any file of the same name in My Documents and returns the copy.
        Return file.CopyTo(ResourceFileInDocument(file).FullName, True)
    End Function

    ''' <summary>マイドキュメントにある同じ名前のファイル</summary>
    Public Shared Function ResourceFileInDocument(file As FileInfo) As FileInfo
        ' Only the file name is kept, so source files with the same name in different folders map
        ' to the same document.
        Return New FileInfo(Path.Combine(MyDocumentPath, file.Name))
    End Function

    ''' <summary>マイドキュメントにある同じ名前のファイルを削除します。</summary>
    Public Shared Sub SameNameFileRemoveFromMyDocument(file As FileInfo)
        Dim documentFile = ResourceFileInDocument(file)
        If documentFile.Exists Then
            documentFile.Delete()
        End If
    End Sub

    ''' <summary>作業に使った問題ファイル (別形式で保存したものを含む) を削除します。</summary>
    Public Shared Sub RemoveQuestionFiles(testContent As TestContent)
        Dim file = testContent.CurrentQuestionFile
        If file Is Nothing Then
            Return
        End If
        ' With no saved variant, GetFileInfoPriorityOne returns a second object for the same path.
        For Each target In {GetFileInfoPriorityOne(file), file}
            ' Refresh updates the cached Exists, so in the same-path case the second pass sees the
            ' file already deleted and skips it.
            target.Refresh()
            If target.Exists Then
                target.Delete()
            End If
        Next
    End Sub
#End Region

#Region "作業フォルダ"
    ''' <summary>作業フォルダの中身をログ以外すべて削除します。</summary>
    Public Shared Sub RemoveAllInWork()
        ' Reading WorkPath creates the folder first, so the loops below never run on a missing
        ' folder.
        Dim work = WorkPath
        For Each file In work.GetFiles()
            If Not file.Name.Equals(LogFileName) Then
                file.Delete()
            End If
        Next
        For Each folder In work.GetDirectories()
            ' Subfolders such as Resources are deleted recursively with their contents.
            folder.Delete(True)
        Next
    End Sub

    ''' <summary>
    ''' 成績の再現用に、結果の完成例の画像を並べたHTMLを作ります (画像は作業フォルダの ResultImages にある前提)。
    ''' </summary>
    Public Shared Sub OutputResultImagesHtml(dataSource As MosDataSet)
        Dim body As New StringBuilder()
        ' Images are written in Number order.
        For Each image In dataSource.TestResultImage.OrderBy(Function(r) r.Number)
            ' The caption is HTML-encoded and the file name URL-escaped; "a b.png" in test 2 gives
            ' the caption "a b" and the source "./ResultImages/Test2/a%20b.png". The relative path
            ' is resolved against the work folder, where the HTML is written.
            body.AppendFormat("<div><p>{0}</p><img src=""./ResultImages/Test{1}/{2}"" /></div>", Net.WebUtility.HtmlEncode(Path.GetFileNameWithoutExtension(image.Name)), image.TestRow.Sort, Uri.EscapeDataString(image.Name)).AppendLine()
        Next
        Dim html = "<!DOCTYPE html>" & vbCrLf & "<html><head><meta charset=""utf-8"" /><title>完成例</title></head><body>" & vbCrLf & body.ToString() & "</body></html>"
        System.IO.File.WriteAllText(GetResultImagesFileInfo().FullName, html, Encoding.UTF8)
    End Sub
#End Region

#Region "OfficeのUI設定 (リボン・クイックアクセスツールバー)"
    Private Shared ReadOnly Property OfficeUiPath As DirectoryInfo
        Get
            ' The Office UI folder under LocalApplicationData; it is not created here.
            Return New DirectoryInfo(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Microsoft", "Office"))
        End Get
    End Property

    Private Shared ReadOnly Property OfficeUiBackupPath As DirectoryInfo
        Get
            ' Created on every read, so backing up can copy into it directly.
            Return Directory.CreateDirectory(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), ApplicationFolderName, "OfficeUI"))
        End Get
    End Property

    ''' <summary>
    ''' 利用者のUI設定ファイルを退避します。既に退避済みのもの (リセット時) は上書きしないので、
    ''' 利用者の設定が試験中のものに置き換わることはありません。
    ''' </summary>
    Public Shared Sub BackupOfficeUiSettings()
        ' When Office has no UI folder there is nothing to back up.
        If Not OfficeUiPath.Exists Then
            Return
        End If
        Dim backup = OfficeUiBackupPath
        For Each file In OfficeUiPath.GetFiles(OfficeUiFilePattern)
            Dim backupFile As New FileInfo(Path.Combine(backup.FullName, file.Name))
            ' An existing backup is kept, so a second call during a reset does not replace the
            ' user's settings with the test's.
            If Not backupFile.Exists Then
                file.CopyTo(backupFile.FullName)
            End If
        Next
    End Sub

    ''' <summary>退避したUI設定ファイルを削除し、試験中のOfficeを既定のUIにします。</summary>
    Public Shared Sub DeleteBackupOfficeUiSettings()
        If Not OfficeUiPath.Exists Then
            Return
        End If
        ' Only live files that have a backup copy are deleted; the copies themselves stay for
        ' RestoreOfficeUiSettings.
        For Each backupFile In OfficeUiBackupPath.GetFiles(OfficeUiFilePattern)
            Dim file As New FileInfo(Path.Combine(OfficeUiPath.FullName, backupFile.Name))
            If file.Exists Then
                file.Delete()
            End If
        Next
    End Sub

    ''' <summary>退避したUI設定ファイルを元に戻し、退避分を削除します。</summary>
    Public Shared Sub RestoreOfficeUiSettings()
        For Each backupFile In OfficeUiBackupPath.GetFiles(OfficeUiFilePattern)
            ' The live file is overwritten first and the backup deleted afterwards, so the backup
            ' folder ends up empty.
            backupFile.CopyTo(Path.Combine(OfficeUiPath.FullName, backupFile.Name), True)
            backupFile.Delete()
        Next
    End Sub
#End Region

#Region "その他"
    ''' <summary>成績データの保存先を変えたときに、成績データと解答ファイルを移します。</summary>
    Public Shared Sub MoveResultData(oldDirectory As DirectoryInfo, newDirectory As DirectoryInfo)
        ' The same folder written another way would otherwise delete each file before moving it onto itself.
        If Not oldDirectory.Exists OrElse oldDirectory.FullName.TrimEnd(Path.DirectorySeparatorChar).Equals(newDirectory.FullName.TrimEnd(Path.DirectorySeparatorChar), StringComparison.OrdinalIgnoreCase) Then
            ' Nothing is moved when the old folder is missing, or when both paths match after
            ' trimming a trailing separator and ignoring case, e.g. C:\Data\ and c:\data.
            Return
        End If
        ' Create does nothing when the folder already exists.
        newDirectory.Create()
        ' The result data file plus every result file matched by the format with "*".
        Dim files = oldDirectory.GetFiles(ResultDataFileName).Concat(oldDirectory.GetFiles(String.Format(My.Resources.ResultFileNameFormat, "*", String.Empty)))
        ' The matches are collected before any file moves, so moving does not change the set being
        ' enumerated.
        For Each file In files.ToList()
            Dim destination = Path.Combine(newDirectory.FullName, file.Name)
            ' FileInfo.MoveTo throws when the destination exists, so a file already there is
            ' replaced by deleting it first.
            If System.IO.File.Exists(destination) Then
                System.IO.File.Delete(destination)
            End If
            file.MoveTo(destination)
        Next
    End Sub

    ''' <summary>実行アセンブリのバージョン "x.y.z"</summary>
    Public Shared Function GetCurrentVersion() As String
        Dim version = Assembly.GetEntryAssembly().GetName().Version
        Return String.Format("{0}.{1}.{2}", version.Major, version.Minor, version.Build)
    End Function

    ''' <summary>管理者権限 (UAC の runas) でプログラムを起動します。</summary>
    Public Shared Sub RunElevated(fileName As String, arguments As String, workingDirectory As String, isWait As Boolean)
        Dim info As New ProcessStartInfo(fileName, arguments)
        ' The "runas" verb takes effect only through the shell, so UseShellExecute must be True.
        info.UseShellExecute = True
        info.Verb = "runas"
        If workingDirectory IsNot Nothing Then
            info.WorkingDirectory = workingDirectory
        End If
        Using process = System.Diagnostics.Process.Start(info)
            ' Process.Start can return Nothing, and waiting happens only when the caller asks for
            ' it.
            If isWait AndAlso process IsNot Nothing Then
                process.WaitForExit()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' ストリームがMP4 (ISO base media) か。先頭の box の種類が "ftyp" かで判定し、読んだ位置は戻します。
    ''' </summary>
    Public Shared Function IsMp4File(stream As Stream) As Boolean
        Dim start = stream.Position
        Dim header(7) As Byte
        ' An MP4 file starts with a 4-byte box size followed by the 4-byte type "ftyp", so 8 bytes
        ' are read.
        Dim length = stream.Read(header, 0, header.Length)
        ' The position is restored before checking, so the caller reads the stream from where it
        ' was; this requires a seekable stream.
        stream.Position = start
        ' A stream shorter than 8 bytes gives False.
        Return length = header.Length AndAlso Encoding.ASCII.GetString(header, 4, 4) = "ftyp"
    End Function
#End Region
End Class
