Imports System.IO
Imports System.Reflection
Imports System.Text

''' <summary>
''' 作業フォルダのログファイルに追記します。複数のスレッドから呼ばれるので書き込みは排他します。
''' </summary>
Public Class LogUtility
    ''' <summary>
    ''' One lock shared by every caller in this process, so only one thread appends to the file at a
    ''' time; it does not coordinate with other processes.
    ''' </summary>
    Private Shared ReadOnly _lock As New Object

    Public Shared Sub WriteEntry(method As MethodBase, message As String, type As TraceEventType)
        ' When DeclaringType is Nothing, the ?. yields Nothing, which formats as empty text, so
        ' the entry reads ".Method message".
        Write(type, String.Format("{0}.{1} {2}", method.DeclaringType?.Name, method.Name, message))
    End Sub

    Public Shared Sub WriteException(ex As Exception, type As TraceEventType, message As String)
        Write(type, message & vbCrLf & ex.ToString())
    End Sub

    Private Shared Sub Write(type As TraceEventType, text As String)
        ' The line is built before the lock is taken, so the timestamp and thread id record the
        ' moment of the call, not the moment of the write.
        Dim line = String.Format("{0:yyyy/MM/dd HH:mm:ss.fff} [{1}] ({2}) {3}{4}", Now, type, Threading.Thread.CurrentThread.ManagedThreadId, text, vbCrLf)
        SyncLock _lock
            ' The path is rebuilt on every write, so a change to the work folder applies to the
            ' next entry; AppendAllText creates the file if it is missing.
            File.AppendAllText(Path.Combine(FileUtility.WorkPath.FullName, FileUtility.LogFileName), line, Encoding.UTF8)
        End SyncLock
    End Sub
End Class
