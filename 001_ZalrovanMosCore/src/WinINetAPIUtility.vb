Imports System.Runtime.InteropServices

''' <summary>
''' wininet.dll のインターネット接続状態の取得
''' </summary>
Public Class WinINetAPIUtility
    ''' <summary>
    ''' Returns True when the system reports a connection; lpdwFlags receives the connection-type
    ''' flags, and dwReserved must be 0.
    ''' </summary>
    <DllImport("wininet.dll", SetLastError:=True)>
    Public Shared Function InternetGetConnectedState(ByRef lpdwFlags As Integer, dwReserved As Integer) As Boolean
    End Function
End Class
