' Starts the program as a single instance. It refuses a second copy and checks whether Access
' 2013, or only the 2016 application, is installed, recording the result on the
' AccessRegistryValue types and TestManager. It then copies saved user settings into
' SettingUtility and hands control to Core.Main.Main. Office applications are quit on every exit
' from the Try, including the early Exit Sub, and unhandled UI-thread exceptions also quit Office
' before exiting. Setting changes made at run time come back through SettingsChanged and are saved
' to the application settings.
Imports System.Diagnostics.CodeAnalysis
Imports Zalrovan.Mos.Core

Public Class Main
    ''' <summary>
    ''' アプリケーションメインループ
    ''' </summary>
    ''' <remarks></remarks>
    <SuppressMessage("Microsoft.Globalization", "CA1303:文字列をハード コードしない",
        Justification:="メインウィンドウにのみ英語で表示するため")>
    <STAThread()> _
    Public Shared Sub Main()
        ' GetProcessesByName includes this process, so a length above 1 means another copy with
        ' the same process name is running. For example, one other copy gives 2, and the program
        ' only warns and returns.
        If Process.GetProcessesByName(Process.GetCurrentProcess().ProcessName).Length > 1 Then
            MessageBox.Show(My.Resources.MessageDoubleBoot, My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Else
            Try
                AddHandler Application.ThreadException, AddressOf Application_ThreadException

                Dim dateExtensions As New List(Of String)
                dateExtensions.AddRange(My.Resources.CourseApplicationExtension.Split(","c))
                If Not Access15Manager.Instance.IsInstalledApplication Then
                    ' Without 2013 but with 2016 installed, the program informs the user and
                    ' continues in 2016 mode. With neither installed, it shows an error and stops.
                    If Access15Manager.Instance.IsInstalled2016Application Then
                        MessageBox.Show(My.Resources.MessageIsNotInstalledTargetOfficeApplication, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ' Has2013 is set separately on each constructed AccessRegistryValue type,
                        ' because a generic type's shared members exist per type argument. These
                        ' four are the types the settings workers read and write.
                        AccessRegistryValue(Of Integer).Has2013 = False
                        AccessRegistryValue(Of String).Has2013 = False
                        AccessRegistryValue(Of Boolean).Has2013 = False
                        AccessRegistryValue(Of Dictionary(Of String, Object)).Has2013 = False

                        TestManager.Instance.Has2013 = False
                        LogUtility.WriteEntry(System.Reflection.MethodBase.GetCurrentMethod(), "Is not Office 2013.", TraceEventType.Information)
                    Else
                        MessageBox.Show(My.Resources.MessageIsNotInstalledOfficeApplication, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        ' Exit Sub leaves from inside the Try, so the Finally still runs
                        ' QuitOfficeApplications.
                        Exit Sub
                    End If
                Else
                    AccessRegistryValue(Of Integer).Has2013 = True
                    AccessRegistryValue(Of String).Has2013 = True
                    AccessRegistryValue(Of Boolean).Has2013 = True
                    AccessRegistryValue(Of Dictionary(Of String, Object)).Has2013 = True

                    TestManager.Instance.Has2013 = True
                    LogUtility.WriteEntry(System.Reflection.MethodBase.GetCurrentMethod(), "Is Office 2013.", TraceEventType.Information)
                End If

                SettingUtility.Instance.SettingsButton_Visible = My.MySettings.Default.SettingsButton_Visible
                SettingUtility.Instance.ResultDatSavePath = My.MySettings.Default.ResultDatSavePath
                SettingUtility.Instance.UserName = My.MySettings.Default.UserName
                SettingUtility.Instance.LastUpdateVersion = My.MySettings.Default.LastUpdateVersion
                ' The handler is attached only after the initial values are copied, so those four
                ' assignments never reach SettingsChanged.
                AddHandler SettingUtility.Instance.ValueChanged, AddressOf SettingsChanged

                ' Runs the shared core with the command-line arguments. Any exception escaping it
                ' is logged as Critical, and the Finally then quits Office.
                Core.Main.Main(My.Application.CommandLineArgs, False)
            Catch exception As Exception
                LogUtility.WriteException(exception, TraceEventType.Critical, "Main Exception")
            Finally
                QuitOfficeApplications()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Officeアプリケーションを終了します。
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared Sub QuitOfficeApplications()
        OfficeManagerFactory.Quit()
    End Sub

    ''' <summary>
    ''' 未処理例外をキャッチする
    ''' </summary>
    ''' <param name="sender">イベントの発生源</param>
    ''' <param name="e">イベントを処理するオブジェクト</param>
    ''' <remarks></remarks>
    Private Shared Sub Application_ThreadException(ByVal sender As Object, ByVal e As System.Threading.ThreadExceptionEventArgs)
        ' Logs first, then tries to quit Office, and logs any failure while quitting.
        ' Application.Exit runs in Finally either way, so shutdown proceeds even when quitting
        ' throws.
        LogUtility.WriteException(e.Exception, TraceEventType.Critical, "Application_ThreadException Start")

        Try
            QuitOfficeApplications()
        Catch exception As Exception
            LogUtility.WriteException(exception, TraceEventType.Critical, "Application_ThreadException Quit")
        Finally
            Application.Exit()
        End Try
    End Sub

    ''' <summary>
    ''' 設定ファイルの内容が変更されたとき発生するイベント
    ''' </summary>
    ''' <param name="key">設定名</param>
    ''' <param name="value">設定値</param>
    ''' <remarks></remarks>
    Private Shared Sub SettingsChanged(key As String, value As String)
        ' The old path is read from the stored setting before it is overwritten below, so result
        ' files move from the previous folder to value. A blank or missing previous path skips the
        ' move. The key match is case-sensitive.
        If key.Equals("ResultDatSavePath") AndAlso Not String.IsNullOrWhiteSpace(My.MySettings.Default.ResultDatSavePath) Then
            ' 結果報告ファイル保存先を変更したとき
            FileUtility.MoveResultData(New IO.DirectoryInfo(My.MySettings.Default.ResultDatSavePath), New IO.DirectoryInfo(value))
        End If
        ' Any key is written through the settings indexer and saved immediately. A key with no
        ' matching setting makes the indexer throw.
        My.MySettings.Default(key) = value
        My.MySettings.Default.Save()
    End Sub
End Class
