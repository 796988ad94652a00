Imports System.Runtime.InteropServices

''' <summary>
''' user32.dll のウィンドウ操作
''' </summary>
Public Class User32APIUtility
    ''' <summary>
    ''' WM_CLOSE asks a window to close when sent with SendMessage; HWND_TOP and HWND_TOPMOST (-1)
    ''' are insert-after values for SetWindowPos.
    ''' </summary>
    Public Const WM_CLOSE As UInt32 = &H10UI
    Public Shared ReadOnly HWND_TOP As IntPtr = IntPtr.Zero
    Public Shared ReadOnly HWND_TOPMOST As IntPtr = New IntPtr(-1)

    ''' <summary>
    ''' SC_CLOSE is the Close command of the system menu; MF_BYCOMMAND makes RemoveMenu treat its
    ''' position argument as a command id rather than an index.
    ''' </summary>
    Private Const SC_CLOSE As Integer = &HF060
    Private Const MF_BYCOMMAND As Integer = &H0

    ''' <summary>
    ''' The flags combine with Or, e.g. IgnoreResize Or IgnoreMove (3) keeps size and position and
    ''' changes only the Z order.
    ''' </summary>
    <Flags()>
    Public Enum SetWindowPosFlags As UInteger
        IgnoreResize = &H1UI
        IgnoreMove = &H2UI
        DoNotActivate = &H10UI
        ShowWindow = &H40UI
    End Enum

    Public Enum GetWindow_Cmd As UInteger
        ''' <summary>
        ''' GW_CHILD makes GetWindow return the child window at the top of the Z order.
        ''' </summary>
        GW_CHILD = 5
    End Enum

    ''' <summary>
    ''' With SetLastError True, Marshal.GetLastWin32Error gives the reason after a False or zero
    ''' return.
    ''' </summary>
    <DllImport("user32.dll", SetLastError:=True)>
    Public Shared Function SetWindowPos(hWnd As IntPtr, hWndInsertAfter As IntPtr, x As Integer, y As Integer, cx As Integer, cy As Integer, uFlags As SetWindowPosFlags) As Boolean
    End Function

    <DllImport("user32.dll")>
    Public Shared Function SetForegroundWindow(hWnd As IntPtr) As Boolean
    End Function

    <DllImport("user32.dll")>
    Public Shared Function ShowWindow(hWnd As IntPtr, nCmdShow As Integer) As Boolean
    End Function

    <DllImport("user32.dll", SetLastError:=True)>
    Public Shared Function MoveWindow(hWnd As IntPtr, x As Integer, y As Integer, nWidth As Integer, nHeight As Integer, bRepaint As Boolean) As Boolean
    End Function

    <DllImport("user32.dll", SetLastError:=True)>
    Public Shared Function GetWindowThreadProcessId(hWnd As IntPtr, ByRef lpdwProcessId As Integer) As Integer
    End Function

    <DllImport("user32.dll")>
    Public Shared Function IsWindowEnabled(hWnd As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' Binds the Unicode W entry point; either argument may be Nothing to match any class or title,
    ''' and IntPtr.Zero is returned when no window matches.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="FindWindowW", CharSet:=CharSet.Unicode, SetLastError:=True)>
    Public Shared Function FindWindow(lpClassName As String, lpWindowName As String) As IntPtr
    End Function

    <DllImport("user32.dll", EntryPoint:="SendMessageW")>
    Public Shared Function SendMessage(hWnd As IntPtr, msg As UInt32, wParam As IntPtr, lParam As IntPtr) As IntPtr
    End Function

    <DllImport("user32.dll", SetLastError:=True)>
    Public Shared Function GetWindow(hWnd As IntPtr, uCmd As GetWindow_Cmd) As IntPtr
    End Function

    <DllImport("user32.dll")>
    Private Shared Function GetSystemMenu(hWnd As IntPtr, bRevert As Boolean) As IntPtr
    End Function

    <DllImport("user32.dll")>
    Private Shared Function RemoveMenu(hMenu As IntPtr, uPosition As Integer, uFlags As Integer) As Boolean
    End Function

    <DllImport("user32.dll")>
    Private Shared Function DrawMenuBar(hWnd As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' ウィンドウの閉じるボタン (システムメニューの「閉じる」) を取り除き、試験中に閉じられないようにします。
    ''' </summary>
    Public Shared Sub UserForm_Initialize(hWnd As IntPtr)
        ' bRevert False returns the window's own copy of the system menu for editing; removing
        ' Close from it also disables the title-bar close button, and DrawMenuBar repaints the
        ' caption.
        Dim hMenu As IntPtr = GetSystemMenu(hWnd, False)
        RemoveMenu(hMenu, SC_CLOSE, MF_BYCOMMAND)
        DrawMenuBar(hWnd)
    End Sub
End Class
