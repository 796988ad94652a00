' Chooses which singleton Office manager handles a file, judging by its extension, and records
' every manager it hands out so Quit can shut them all down. It can also find Office processes
' that are already running, using process names read from a comma-separated resource. It can ask
' those processes to close, and IsReady combines that with user prompts before work begins.
Imports System.Runtime.CompilerServices
Imports Microsoft.Office.Interop
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.IO

''' <summary>
''' AbstractOfficeManagerのFactoryオブジェクト。
''' 拡張子からの操作対象アプリケーション判定を行う。
''' 一度作成済みのManagerを記録し、オブジェクトを二重に生成しない。
''' </summary>
''' <remarks>
''' </remarks>
Public Class OfficeManagerFactory

    ''' <summary>
    ''' 立ち上げる前にOffice関連のプロセスがもう動いていないか確認する(パフォーマンスが低下する)
    ''' </summary>
    ''' <value>Office関連のプロセスがもう動いていないかどうか。</value>
    ''' <returns>Office関連のプロセスがもう動いていないかどうか。</returns>
    Public Shared ReadOnly Property IsReady() As Boolean
        Get
            ' Flow: nothing running gives True at once. Otherwise the user is asked, and No gives
            ' False. On Yes, QuitAll runs and the check is repeated; an exception from either step
            ' counts as still running.
            If Not IsAlreadyRunOfficeApplication() Then
                Return True
            End If

            'すでに起動している.
            If MessageBox.Show(AssemblyUtility.GetMessageText(MessageTypes.MessageIsAlreadyRunOfficeApplication), System.Windows.Forms.Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
                                            MessageBoxDefaultButton.Button2, _
                                            MessageBoxOptions.ServiceNotification) = DialogResult.No Then
                Return False
            End If
            Dim exists As Boolean = False
            Try
                QuitAll()
                exists = IsAlreadyRunOfficeApplication()
            Catch exp As Exception
                exists = True
            End Try

            If exists Then
                MessageBox.Show(AssemblyUtility.GetMessageText(MessageTypes.MessageCouldNotEndOfficeApplication), System.Windows.Forms.Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information, _
                                                    MessageBoxDefaultButton.Button1, _
                                                    MessageBoxOptions.ServiceNotification)
                Return False
            Else 'すでに起動しているOfficeアプリケーションは無い
                Return True
            End If
        End Get
    End Property

    ''' <summary>
    ''' Office 関連のプロセス名を保持する。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared ReadOnly Property OfficeApplicationProcessNames() As List(Of String)
        Get
            If co Is Nothing Then
                ' Read once and cached in co. The entries are not trimmed, so a space after a
                ' comma becomes part of the name that is matched.
                Dim procNames As String = AssemblyUtility.GetResourceText(ResourceNames.ApplicationNames)
                Dim tmp() As String = procNames.Split(","c)
                co = New List(Of String)
                co.AddRange(tmp)
            End If
            Return co
        End Get
    End Property
    ''' <summary>
    ''' 操作対象である(力のある）アプリケーションの保持リスト
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared _usedManagers As New List(Of AbstractOfficeManager)

    Private Shared co As System.Collections.Generic.List(Of String)

    ''' <summary>
    ''' ファイル名で、操作対象のManagerを取得する。
    ''' ファイル名から拡張子を取り出して、拡張子の判定に委譲する。
    ''' </summary>
    ''' <param name="fileName">ファイル名</param>
    ''' <returns>操作対象</returns>
    ''' <remarks>ないなら、nullが帰る。</remarks>
    Public Shared Function GetManagerByFileName(ByVal fileName As String) As AbstractOfficeManager
        ' For "report.xlsx" this yields ".xlsx" and therefore the Excel manager. A name without an
        ' extension yields "" and therefore Nothing.
        Dim ext As String = Path.GetExtension(fileName)
        Return GetManagerByFileExtension(ext)
    End Function

    ''' <summary>
    ''' 拡張子から開く操作対象のオブジェクト(Manager)を判定する
    ''' </summary>
    ''' <param name="extension">拡張子</param>
    ''' <returns>オブジェクト。存在しないならnull</returns>
    ''' <remarks>同一アプリケーションは、ひとつだけのインスタンスが生成される</remarks>
    Public Shared Function GetManagerByFileExtension(ByVal [extension] As String) As AbstractOfficeManager
        Dim result As AbstractOfficeManager
        ' Each branch returns the same singleton every time. Registering it in _usedManagers
        ' happens only on the first request, so Quit reaches each manager once.
        Select Case [extension]
            Case ".docx", ".docm", ".doc"
                result = Word15Manager.Instance
                If Not _usedManagers.Contains(result) Then
                    _usedManagers.Add(result)
                End If
            Case ".xlsx", ".xlsm", ".xls", ".csv"
                result = Excel15Manager.Instance
                If Not _usedManagers.Contains(result) Then
                    _usedManagers.Add(result)
                End If
            Case ".pptx", ".pptm", ".ppt"
                result = PowerPoint15Manager.Instance
                If Not _usedManagers.Contains(result) Then
                    _usedManagers.Add(result)
                End If
            Case ".accdb", ".mdb"
                result = Access15Manager.Instance
                If Not _usedManagers.Contains(result) Then
                    _usedManagers.Add(result)
                End If
            Case Else
                Return Nothing
        End Select
        Return result
    End Function


    ''' <summary>
    ''' 終了操作を行う。
    ''' <remarks>
    ''' 開いているファイルを閉じて終了する。
    ''' </remarks>
    ''' </summary>
    Public Shared Sub Quit()
        ' Managers quit in the order they were first requested; an exception from one stops the
        ' loop before the rest.
        For Each manager As AbstractOfficeManager In _usedManagers
            manager.Quit()
        Next
    End Sub

    ''' <summary>
    ''' 開かれているアプリケーションを終了する
    ''' </summary>
    Public Shared Sub QuitAll()
        Dim procNames As List(Of String) = OfficeApplicationProcessNames
        For Each name As String In procNames
            Dim procs() As Process = Process.GetProcessesByName(name)
            For Each proc As Process In procs
                Using proc
                    ' Asks each process to close its main window instead of killing it, then waits
                    ' up to 5000 ms. Many processes can therefore block for several seconds. A
                    ' process that is still running afterwards is left alone.
                    proc.CloseMainWindow()
                    proc.WaitForExit(5000)
                End Using
            Next
        Next
    End Sub

    ''' <summary>
    ''' 立ち上げ中のOfficeアプリケーションがないか調べる
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function IsAlreadyRunOfficeApplication() As Boolean
        Dim procNames As List(Of String) = OfficeApplicationProcessNames
        ' Stops at the first name that has any running process.
        For Each name As String In procNames
            Dim procs() As Process = Process.GetProcessesByName(name)
            If 0 < procs.Length Then
                Return True
            End If
        Next
        Return False
    End Function


End Class
