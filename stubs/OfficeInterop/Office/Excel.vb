' Stand-in for the Microsoft.Office.Interop.Excel interop assembly (Office is not installed on this machine).
' Only the members Excel15Manager calls, as plain classes; a workbook is its file on disk, nothing is drawn.
Imports System.IO
Imports System.Runtime.InteropServices

Namespace Microsoft.Office.Interop.Excel

    <ProgId("Excel.Application.15")>
    Public Class Application
        Public Property Top As Double
        Public Property Left As Double
        Public Property Width As Double
        Public Property Height As Double
        Public Property WindowState As XlWindowState = XlWindowState.xlNormal
        Public Property IgnoreRemoteRequests As Boolean
        Public Property DisplayFormulaBar As Boolean = True
        Public Property Visible As Boolean
        Public Property DisplayAlerts As Boolean = True
        Public ReadOnly Property Workbooks As New Workbooks()

        ''' <summary>The stand-in has no window, so there is no handle.</summary>
        Public ReadOnly Property Hwnd As Integer
            Get
                Return 0
            End Get
        End Property
    End Class

    Public Class Workbooks
        Implements IEnumerable

        Private ReadOnly _books As New List(Of Workbook)

        ''' <summary>A missing file fails with Excel's "file not found" code, as Excel does.</summary>
        Public Function Open(Filename As String) As Workbook
            If Not File.Exists(Filename) Then
                Throw New COMException(Filename & " が見つかりません。", &H800A03EC)
            End If
            Dim book As New Workbook(Me, Path.GetFullPath(Filename))
            _books.Add(book)
            Return book
        End Function

        Friend Sub Remove(book As Workbook)
            _books.Remove(book)
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _books.ToList().GetEnumerator()
        End Function
    End Class

    Public Class Workbook
        Private ReadOnly _owner As Workbooks

        Friend Sub New(owner As Workbooks, fullName As String)
            _owner = owner
            Me.FullName = fullName
        End Sub

        Public ReadOnly Property FullName As String

        Public ReadOnly Property FileFormat As XlFileFormat
            Get
                Select Case Path.GetExtension(FullName).ToLowerInvariant()
                    Case ".xlsx"
                        Return XlFileFormat.xlOpenXMLWorkbook
                    Case ".xlsm"
                        Return XlFileFormat.xlOpenXMLWorkbookMacroEnabled
                    Case Else
                        Return XlFileFormat.xlWorkbookNormal
                End Select
            End Get
        End Property

        ''' <summary>Nothing is edited in memory: the file on disk already is the workbook.</summary>
        Public Sub Save()
        End Sub

        ''' <summary>Copies the workbook's file to Filename as it is (the stand-in converts no format) and continues as that file.</summary>
        Public Sub SaveAs(Filename As Object, FileFormat As Object, Password As Object, WriteResPassword As Object,
                          ReadOnlyRecommended As Object, CreateBackup As Object, AccessMode As XlSaveAsAccessMode,
                          ConflictResolution As Object, AddToMru As Object, TextCodepage As Object,
                          TextVisualLayout As Object, Local As Object)
            Dim target As String = Path.GetFullPath(CStr(Filename))
            File.Copy(FullName, target, True)
            _FullName = target
        End Sub

        Public Sub Close()
            _owner.Remove(Me)
        End Sub
    End Class

    Public Enum XlWindowState
        xlMaximized = -4137
        xlMinimized = -4140
        xlNormal = -4143
    End Enum

    Public Enum XlFileFormat
        xlWorkbookNormal = -4143
        xlOpenXMLWorkbook = 51
        xlOpenXMLWorkbookMacroEnabled = 52
    End Enum

    Public Enum XlSaveAsAccessMode
        xlNoChange = 1
    End Enum

End Namespace
