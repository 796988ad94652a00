Imports System.Runtime.InteropServices

''' <summary>
''' ntdll.dll のOSバージョン取得。互換性マニフェストに左右されない実際のバージョンを返します。
''' </summary>
Public Class NtDllAPIUtility

    ''' <summary>
    ''' Sequential layout with Unicode strings matches the wide-character structure that
    ''' RtlGetVersion fills in, so szCSDVersion marshals as 128 UTF-16 characters.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)>
    Private Structure OSVERSIONINFO
        Public dwOSVersionInfoSize As Integer
        Public dwMajorVersion As Integer
        Public dwMinorVersion As Integer
        Public dwBuildNumber As Integer
        Public dwPlatformId As Integer
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=128)>
        Public szCSDVersion As String
    End Structure

    <DllImport("ntdll.dll")>
    Private Shared Function RtlGetVersion(ByRef versionInfo As OSVERSIONINFO) As Integer
    End Function

    Public Shared Function GetOsVersionByRtlGetVersion() As Version
        Dim info As New OSVERSIONINFO
        ' RtlGetVersion reads this size field to tell which structure it was given, so the field
        ' must be set before the call.
        info.dwOSVersionInfoSize = Marshal.SizeOf(GetType(OSVERSIONINFO))
        RtlGetVersion(info)
        ' The build number becomes Version.Build and Revision stays undefined (-1), so for example
        ' major 10, minor 0, build 19045 gives 10.0.19045.
        Return New Version(info.dwMajorVersion, info.dwMinorVersion, info.dwBuildNumber)
    End Function
End Class
