Imports System.Net
Imports System.Net.Cache
Imports System.Xml.XPath
Imports System.IO
Imports System.Reflection

''' <summary>
''' Single shared instance that holds the list of pending updates. ReloadUpdateInfoBySupportSite
''' downloads the update XML into the work folder, loads it, drops entries not newer than the
''' running version and raises UpdateInfoChanged. Update then passes the remaining file names to the
''' external updater.
''' </summary>
Public Class UpdateManager
    Public Delegate Sub UpdateInfoChangedEventHandler(sender As Object, e As EventArgs)
    Private _updateInfo As MosDataSet

    ''' <summary>
    ''' The constructor is private so that only the shared instance exists. It adds TLS 1.2 to the
    ''' protocols allowed for every ServicePointManager connection in the process.
    ''' </summary>
    Private Sub New()
        Net.ServicePointManager.SecurityProtocol = Net.ServicePointManager.SecurityProtocol Or
             SecurityProtocolType.Tls12
    End Sub

    Public Shared ReadOnly Property Instance As UpdateManager
        Get
            Return _instance
        End Get
    End Property

    ''' <summary>
    ''' Initialized together with the class's other shared state, before Instance first returns it.
    ''' </summary>
    Private Shared ReadOnly _instance As New UpdateManager

    ''' <summary>
    ''' The resource can hold several URLs separated by CRLF. DownloadUpdatesInformation tries them
    ''' in order.
    ''' </summary>
    Private ReadOnly Property UpdateInfoFileUrls As String
        Get
            Return AssemblyUtility.GetResourceText(ResourceNames.UpdateInfoFileUrls)
        End Get
    End Property

    ''' <summary>
    ''' Names the local copy after the last path segment of the first URL, so a first URL ending in
    ''' "/info.xml" maps to "&lt;work folder&gt;\info.xml". All mirrors therefore share one local
    ''' file.
    ''' </summary>
    Public ReadOnly Property UpdateInfoFileInfo As FileInfo
        Get
            ' The double negative reads as "entry assembly is Nothing", which returns Nothing in
            ' design mode.
            If Not Assembly.GetEntryAssembly IsNot Nothing Then
                Return Nothing
            End If

            Dim workPath = FileUtility.WorkPath.FullName

            If String.IsNullOrEmpty(UpdateInfoFileUrls) Then
                Return Nothing
            End If

            Dim urls = Split(UpdateInfoFileUrls, vbCrLf).ToList
            Dim filePath = urls.FirstOrDefault

            If String.IsNullOrEmpty(filePath) Then
                Return Nothing
            End If

            Return New FileInfo(Path.Combine(workPath, Path.GetFileName(filePath)))
        End Get
    End Property

    Public ReadOnly Property UpdateInfo As MosDataSet
        Get
            Return _updateInfo
        End Get
    End Property

    ''' <summary>
    ''' The highest version among rows not older than the running version. It is an empty string
    ''' when there is no such row, and Nothing before any info is loaded.
    ''' </summary>
    Public ReadOnly Property LastUpdateVersion As String
        Get
            If UpdateInfo Is Nothing OrElse Me.UpdateInfo.UpdateInfo Is Nothing Then
                Return Nothing
            End If

            Dim currentVersion = FileUtility.GetCurrentVersion

            Dim lastRelease As String = String.Empty
            For Each row In (From r In Me.UpdateInfo.UpdateInfo Where CompareVersion(currentVersion, r.Version) <= 0)
                If String.IsNullOrEmpty(lastRelease) OrElse CompareVersion(lastRelease, row.Version) < 0 Then
                    lastRelease = row.Version
                End If
            Next

            Return lastRelease
        End Get
    End Property

    ''' <summary>
    ''' Compares dot-separated versions segment by segment as numbers. A missing or non-numeric
    ''' segment counts as 0, so "1.2" equals "1.2.0" and "1.10" is greater than "1.9".
    ''' </summary>
    Private Shared Function CompareVersion(ByVal a As String, ByVal b As String) As Integer
        Dim x = If(a, String.Empty).Split("."c)
        Dim y = If(b, String.Empty).Split("."c)
        For i = 0 To Math.Max(x.Length, y.Length) - 1
            Dim p As Long = 0
            Dim q As Long = 0
            If i < x.Length Then Long.TryParse(x(i), p)
            If i < y.Length Then Long.TryParse(y(i), q)
            If p <> q Then Return p.CompareTo(q)
        Next
        Return 0
    End Function

    Private ReadOnly Property LastUpdateData As MosDataSet.LastUpdateRow
        Get
            If UpdateInfo Is Nothing OrElse UpdateInfo.LastUpdate Is Nothing OrElse (UpdateInfo.LastUpdate.Rows.Count = 0) Then
                Return Nothing
            End If

            Return UpdateInfo.LastUpdate.Rows(0)
        End Get
    End Property

    ''' <summary>
    ''' Formats the date in the current culture's short date pattern. With no LastUpdate row it
    ''' parses the FirstReleaseDate resource instead, which must match "yyyy/MM/dd" or ParseExact
    ''' throws.
    ''' </summary>
    Public ReadOnly Property LastUpdateProgramFile As String
        Get
            If LastUpdateData Is Nothing Then
                Return Date.ParseExact(AssemblyUtility.GetResourceText(ResourceNames.FirstReleaseDate), "yyyy/MM/dd", Nothing).ToString("d")
            End If

            Return LastUpdateData.ProgramFile.ToString("d")
        End Get
    End Property

    ''' <summary>
    ''' Does nothing until update info is loaded and contains rows. The updater receives the URL
    ''' resource text first, then each file name passed through QuoteArgument. It is started
    ''' elevated from the application's own folder.
    ''' </summary>
    Public Sub Update()
        If Me.UpdateInfo Is Nothing Then
            Return
        End If

        If Me.UpdateInfo.UpdateInfo.Rows.Count = 0 Then
            Return
        End If

        Dim files As New List(Of String)

        files.Add(UpdateInfoFileUrls)

        For Each updateRow As MosDataSet.UpdateInfoRow In UpdateInfo.UpdateInfo.Rows
            files.Add(QuoteArgument(updateRow.FileName))
        Next
        Dim arguments = Join(files.ToArray, Space(1))

        Dim updaterPath = IO.Path.Combine(IO.Path.GetDirectoryName(Windows.Forms.Application.ExecutablePath), "Zalrovan.Mos.UpdateManager.exe")
        FileUtility.RunElevated(updaterPath, arguments, Nothing, True)
    End Sub

    ''' <summary>
    ''' Quotes one argument so that Windows command-line parsing gives it back unchanged. Plain
    ''' non-empty values pass through, and an empty value becomes a pair of quotes. For example, a
    ''' b\ becomes "a b\\", and say "x" becomes "say \"x\"".
    ''' </summary>
    Private Shared Function QuoteArgument(ByVal value As String) As String
        If value Is Nothing Then
            value = String.Empty
        End If

        If value.Length > 0 AndAlso value.IndexOfAny(New Char() {" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf, """"c}) < 0 Then
            Return value
        End If

        Dim builder As New System.Text.StringBuilder("""")
        Dim backslashes = 0
        For Each c As Char In value
            If c = "\"c Then
                backslashes += 1
            ElseIf c = """"c Then
                ' Before a quote, n pending backslashes are written as 2n+1: 2n of them come back
                ' as n literal backslashes, and the last one escapes the quote.
                builder.Append("\"c, backslashes * 2 + 1)
                builder.Append(c)
                backslashes = 0
            Else
                builder.Append("\"c, backslashes)
                builder.Append(c)
                backslashes = 0
            End If
        Next
        ' Trailing backslashes are doubled so the closing quote is not read as escaped.
        builder.Append("\"c, backslashes * 2)
        builder.Append(""""c)

        Return builder.ToString()
    End Function

    ''' <summary>
    ''' When the download step is skipped because the network or URLs are unavailable, an older file
    ''' left in the work folder is loaded instead. When no file exists, the event still fires but
    ''' the previous info is kept.
    ''' </summary>
    Public Sub ReloadUpdateInfoBySupportSite()
        DownloadUpdatesInformation()

        If UpdateInfoFileInfo Is Nothing OrElse Not UpdateInfoFileInfo.Exists Then
            RaiseEvent UpdateInfoChanged(Me, Nothing)
            Return
        End If

        Dim newInfo = New MosDataSet
        ' ReadXml throws on a malformed file. That happens before the old data set is disposed, so
        ' the old data survives.
        newInfo.ReadXml(UpdateInfoFileInfo.FullName)

        If _updateInfo IsNot Nothing Then
            _updateInfo.Dispose()
            _updateInfo = Nothing
        End If

        Dim currentVersion = FileUtility.GetCurrentVersion
        Dim removeCollection As New List(Of MosDataSet.UpdateInfoRow)
        ' Rows are collected first and removed afterwards, because deleting from the table while
        ' the query enumerates it would break the enumeration.
        For Each removeRow In (From row In newInfo.UpdateInfo Where CompareVersion(row.Version, currentVersion) <= 0)
            removeCollection.Add(removeRow)
        Next

        For Each removeRow In removeCollection
            newInfo.UpdateInfo.RemoveUpdateInfoRow(removeRow)
        Next

        _updateInfo = newInfo

        ' Handlers receive Nothing rather than EventArgs.Empty as the event arguments.
        RaiseEvent UpdateInfoChanged(Me, Nothing)
    End Sub

    <DebuggerStepThrough()>
    Private Sub DownloadUpdatesInformation()
        If Not IsUpdateAvaliable() Then
            Return
        End If

        If UpdateInfoFileInfo.Exists Then
            UpdateInfoFileInfo.Delete()
        End If

        Dim allUrls = UpdateInfoFileUrls
        Dim urls = Split(UpdateInfoFileUrls, vbCrLf).ToList

        Try
            For Each url In urls
                Using client = New WebClient
                    ' NoCacheNoStore bypasses every cache, so each download fetches the current
                    ' file.
                    client.CachePolicy = New Cache.RequestCachePolicy(Cache.RequestCacheLevel.NoCacheNoStore)
                    client.Encoding = System.Text.Encoding.UTF8

                    ' ロギング
                    Try

                        LogUtility.WriteEntry(System.Reflection.MethodBase.GetCurrentMethod(), "更新プログラム情報のダウンロードを開始:" & url, TraceEventType.Information)
                        Windows.Forms.Application.DoEvents()
                        client.DownloadFile(url, UpdateInfoFileInfo.FullName)

                        Debug.WriteLine(url)
                        Debug.WriteLine("ダウンロード成功")
                        Exit For

                    Catch ex As Exception
                        Debug.WriteLine(url)
                        Debug.WriteLine(ex.ToString)
                    End Try

                End Using

            Next
        Catch ex As Exception
            LogUtility.WriteException(ex, TraceEventType.Critical, "DownloadUpdatesInformation Exception")

        End Try
    End Sub

    <DebuggerStepThrough()>
    Private Function IsUpdateAvaliable() As Boolean
        Dim b As Integer

        If Not My.Computer.Network.IsAvailable Then
            Return False
        End If

        If Not (WinINetAPIUtility.InternetGetConnectedState(b, 0)) Then
            Return False
        End If

        If String.IsNullOrEmpty(UpdateInfoFileUrls) Then
            Return False
        End If

        Return True
    End Function

    Public Event UpdateInfoChanged As UpdateInfoChangedEventHandler

End Class
