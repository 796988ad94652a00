' Stand-in for the Microsoft.Office.Interop.Word interop assembly (Office is not installed on this machine).
' Only the members Word15Manager calls, as plain classes; a document is its file on disk, nothing is drawn.
Imports System.IO
Imports System.Runtime.InteropServices

Namespace Microsoft.Office.Interop.Word

    Public Interface _Application
        Sub Quit()
    End Interface

    <ProgId("Word.Application.15")>
    Public Class Application
        Implements _Application

        Public Sub New()
            Documents = New Documents(Me)
        End Sub

        Public ReadOnly Property Documents As Documents
        Public ReadOnly Property Templates As New Templates()
        Public Property Top As Integer
        Public Property Left As Integer
        Public Property Width As Integer
        Public Property Height As Integer
        Public Property WindowState As WdWindowState = WdWindowState.wdWindowStateNormal
        Public Property Caption As String = "Word"
        Public Property Visible As Boolean
        Public Property DisplayAlerts As WdAlertLevel = WdAlertLevel.wdAlertsAll

        ''' <summary>The window of the document opened last; Nothing while no document is open.</summary>
        Public ReadOnly Property ActiveWindow As Window
            Get
                Return Documents.LastOpened()?.ActiveWindow
            End Get
        End Property

        ''' <summary>Moves the insertion point to the last edit; the stand-in has no insertion point.</summary>
        Public Sub GoBack()
        End Sub

        ''' <summary>The stand-in has no window to activate.</summary>
        Public Sub Activate()
        End Sub

        Public Sub Quit() Implements _Application.Quit
            Documents.CloseAll()
        End Sub
    End Class

    Public Class Documents
        Implements IEnumerable

        Private ReadOnly _application As Application
        Private ReadOnly _documents As New List(Of Document)

        Friend Sub New(application As Application)
            _application = application
        End Sub

        ''' <summary>A missing file fails with Word's "file not found" code, as Word does.</summary>
        Public Function Open(FileName As Object) As Document
            Dim name As String = CStr(FileName)
            If Not File.Exists(name) Then
                Throw New COMException(name & " が見つかりません。", &H800A03EC)
            End If
            Dim doc As New Document(_application, Path.GetFullPath(name))
            _documents.Add(doc)
            Return doc
        End Function

        Friend Function LastOpened() As Document
            Return _documents.LastOrDefault()
        End Function

        Friend Sub Remove(doc As Document)
            _documents.Remove(doc)
        End Sub

        Friend Sub CloseAll()
            _documents.Clear()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _documents.ToList().GetEnumerator()
        End Function
    End Class

    Public Interface _Document
        Sub Close()
    End Interface

    Public Class Document
        Implements _Document

        Friend Sub New(application As Application, fullName As String)
            Me.Application = application
            Me.FullName = fullName
            ActiveWindow = New Window(Path.GetFileName(fullName))
        End Sub

        Public ReadOnly Property Application As Application
        Public ReadOnly Property FullName As String
        Public ReadOnly Property ActiveWindow As Window

        ''' <summary>Only macro-enabled files (.docm, .dotm) can hold a VBA project.</summary>
        Public ReadOnly Property HasVBProject As Boolean
            Get
                Dim ext As String = Path.GetExtension(FullName).ToLowerInvariant()
                Return ext = ".docm" OrElse ext = ".dotm"
            End Get
        End Property

        ''' <summary>Nothing is edited in memory: the file on disk already is the document.</summary>
        Public Sub Save()
        End Sub

        ''' <summary>Copies the document's file to FileName as it is (the stand-in converts no format) and continues as that file.</summary>
        Public Sub SaveAs2(FileName As Object, FileFormat As Object)
            Dim target As String = Path.GetFullPath(CStr(FileName))
            File.Copy(_FullName, target, True)
            _FullName = target
        End Sub

        Public Sub Close() Implements _Document.Close
            Application.Documents.Remove(Me)
        End Sub
    End Class

    Public Class Window
        Friend Sub New(caption As String)
            Me.Caption = caption
            Panes = New Panes(Me)
        End Sub

        Public Property Caption As String
        Public ReadOnly Property View As New View()
        Public ReadOnly Property Panes As Panes

        Public ReadOnly Property ActivePane As Pane
            Get
                Return Panes(1)
            End Get
        End Property
    End Class

    Public Class Panes
        Private ReadOnly _panes As New List(Of Pane)

        Friend Sub New(window As Window)
            _panes.Add(New Pane(Me, window.View))
        End Sub

        Default Public ReadOnly Property Item(Index As Integer) As Pane
            Get
                Return _panes(Index - 1)
            End Get
        End Property

        Friend Sub Remove(pane As Pane)
            _panes.Remove(pane)
        End Sub
    End Class

    Public Class Pane
        Private ReadOnly _owner As Panes

        Friend Sub New(owner As Panes, view As View)
            _owner = owner
            Me.View = view
        End Sub

        Public ReadOnly Property View As View

        Public Sub Close()
            _owner.Remove(Me)
        End Sub
    End Class

    Public Class View
        Public Property SplitSpecial As WdSpecialPane = WdSpecialPane.wdPaneNone
        Public Property Type As WdViewType = WdViewType.wdPrintView
        Public Property SeekView As WdSeekView = WdSeekView.wdSeekMainDocument
        Public ReadOnly Property Zoom As New Zoom()
    End Class

    Public Class Zoom
        Public Property Percentage As Integer = 100
    End Class

    ''' <summary>The stand-in loads no templates, so the collection is empty.</summary>
    Public Class Templates
        Implements IEnumerable

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return New List(Of Template)().GetEnumerator()
        End Function
    End Class

    Public Class Template
        Public Sub Save()
        End Sub
    End Class

    Public Enum WdWindowState
        wdWindowStateNormal = 0
        wdWindowStateMaximize = 1
        wdWindowStateMinimize = 2
    End Enum

    Public Enum WdAlertLevel
        wdAlertsNone = 0
        wdAlertsAll = -1
    End Enum

    Public Enum WdSpecialPane
        wdPaneNone = 0
    End Enum

    Public Enum WdViewType
        wdNormalView = 1
        wdOutlineView = 2
        wdPrintView = 3
    End Enum

    Public Enum WdSeekView
        wdSeekMainDocument = 0
    End Enum

    Public Enum WdSaveFormat
        wdFormatXMLDocumentMacroEnabled = 13
    End Enum

End Namespace
