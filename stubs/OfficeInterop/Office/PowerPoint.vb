' Stand-in for the Microsoft.Office.Interop.PowerPoint interop assembly (Office is not installed on this machine).
' Only the members PowerPoint15Manager calls, as plain classes; a presentation is its file on disk, nothing is drawn
' and no slide show runs, so the events are declared for the manager's handlers but nothing here raises them.
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Core

Namespace Microsoft.Office.Interop.PowerPoint

    Public Class Application
        Public Sub New()
            Presentations = New Presentations(Me)
        End Sub

        Public Event PresentationBeforeClose(Pres As Presentation, ByRef Cancel As Boolean)
        Public Event SlideShowBegin(Wn As SlideShowWindow)
        Public Event SlideShowEnd(Pres As Presentation)

        Public ReadOnly Property Presentations As Presentations
        Public ReadOnly Property SlideShowWindows As New SlideShowWindows()
        Public Property Top As Single
        Public Property Left As Single
        Public Property Width As Single
        Public Property Height As Single
        Public Property WindowState As PpWindowState = PpWindowState.ppWindowNormal
        Public Property Visible As MsoTriState = MsoTriState.msoFalse
        Public Property DisplayAlerts As PpAlertLevel = PpAlertLevel.ppAlertsAll
        Public Property Caption As String = "PowerPoint"

        ''' <summary>The presentation opened last; Nothing while none is open.</summary>
        Public ReadOnly Property ActivePresentation As Presentation
            Get
                Return Presentations.LastOpened()
            End Get
        End Property

        Public ReadOnly Property ActiveWindow As DocumentWindow
            Get
                Return ActivePresentation?.Window
            End Get
        End Property

        ''' <summary>The stand-in has no window to activate.</summary>
        Public Sub Activate()
        End Sub

        Public Sub Quit()
            Presentations.CloseAll()
        End Sub
    End Class

    Public Class Presentations
        Private ReadOnly _application As Application
        Private ReadOnly _presentations As New List(Of Presentation)

        Friend Sub New(application As Application)
            _application = application
        End Sub

        ''' <summary>A missing file fails with PowerPoint's "file not found" code.</summary>
        Public Function Open(FileName As String, [ReadOnly] As MsoTriState, Untitled As MsoTriState, WithWindow As MsoTriState) As Presentation
            If Not File.Exists(FileName) Then
                Throw New COMException(FileName & " が見つかりません。", &H800A03EC)
            End If
            Dim pres As New Presentation(_application, Path.GetFullPath(FileName))
            _presentations.Add(pres)
            Return pres
        End Function

        Friend Function LastOpened() As Presentation
            Return _presentations.LastOrDefault()
        End Function

        Friend Sub Remove(pres As Presentation)
            _presentations.Remove(pres)
        End Sub

        Friend Sub CloseAll()
            _presentations.Clear()
        End Sub
    End Class

    Public Class Presentation
        Friend Sub New(application As Application, fullName As String)
            Me.Application = application
            Me.FullName = fullName
            Window = New DocumentWindow With {.Caption = Path.GetFileName(fullName)}
        End Sub

        Public ReadOnly Property Application As Application
        Public ReadOnly Property FullName As String
        Public ReadOnly Property PrintOptions As New PrintOptions()
        Friend ReadOnly Property Window As DocumentWindow

        ''' <summary>Only macro-enabled files (.pptm, .potm, .ppsm) can hold a VBA project.</summary>
        Public ReadOnly Property HasVBProject As Boolean
            Get
                Dim ext As String = Path.GetExtension(FullName).ToLowerInvariant()
                Return ext = ".pptm" OrElse ext = ".potm" OrElse ext = ".ppsm"
            End Get
        End Property

        ''' <summary>Nothing is edited in memory: the file on disk already is the presentation.</summary>
        Public Sub Save()
        End Sub

        ''' <summary>Copies the presentation's file to FileName as it is (the stand-in converts no format) and continues as that file.</summary>
        Public Sub SaveAs(FileName As String, FileFormat As PpSaveAsFileType, EmbedTrueTypeFonts As MsoTriState)
            Dim target As String = Path.GetFullPath(FileName)
            File.Copy(_FullName, target, True)
            _FullName = target
        End Sub

        Public Sub Close()
            Application.Presentations.Remove(Me)
        End Sub
    End Class

    Public Class DocumentWindow
        Public Property Caption As String
    End Class

    Public Class SlideShowWindow
        ''' <summary>The stand-in has no window to activate.</summary>
        Public Sub Activate()
        End Sub
    End Class

    ''' <summary>No slide show runs in the stand-in, so the collection stays empty.</summary>
    Public Class SlideShowWindows
        Private ReadOnly _windows As New List(Of SlideShowWindow)

        Public ReadOnly Property Count As Integer
            Get
                Return _windows.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Integer) As SlideShowWindow
            Get
                Return _windows(Index - 1)
            End Get
        End Property
    End Class

    ''' <summary>PowerPoint's print settings of a presentation, with PowerPoint's defaults.</summary>
    Public Class PrintOptions
        Public Property ActivePrinter As String = ""
        Public Property Collate As MsoTriState = MsoTriState.msoTrue
        Public Property FitToPage As MsoTriState = MsoTriState.msoFalse
        Public Property FrameSlides As MsoTriState = MsoTriState.msoFalse
        Public Property HandoutOrder As PpPrintHandoutOrder = PpPrintHandoutOrder.ppPrintHandoutVerticalFirst
        Public Property HighQuality As MsoTriState = MsoTriState.msoFalse
        Public Property NumberOfCopies As Integer = 1
        Public Property OutputType As PpPrintOutputType = PpPrintOutputType.ppPrintOutputSlides
        Public Property PrintColorType As PpPrintColorType = PpPrintColorType.ppPrintColor
        Public Property PrintComments As MsoTriState = MsoTriState.msoFalse
        Public Property PrintFontsAsGraphics As MsoTriState = MsoTriState.msoFalse
        Public Property PrintHiddenSlides As MsoTriState = MsoTriState.msoFalse
        Public Property PrintInBackground As MsoTriState = MsoTriState.msoTrue
        Public Property sectionIndex As Integer = 1
        Public Property SlideShowName As String = ""
        Public ReadOnly Property Ranges As New PrintRanges()
    End Class

    ''' <summary>No ranges set means the whole presentation is printed.</summary>
    Public Class PrintRanges
        Implements IEnumerable

        Private ReadOnly _ranges As New List(Of PrintRange)

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _ranges.GetEnumerator()
        End Function
    End Class

    Public Class PrintRange
        Public Property Start As Integer
        Public Property [End] As Integer
    End Class

    Public Enum PpWindowState
        ppWindowNormal = 1
        ppWindowMinimized = 2
        ppWindowMaximized = 3
    End Enum

    Public Enum PpAlertLevel
        ppAlertsNone = 1
        ppAlertsAll = 2
    End Enum

    Public Enum PpSaveAsFileType
        ppSaveAsOpenXMLPresentationMacroEnabled = 25
    End Enum

    Public Enum PpPrintHandoutOrder
        ppPrintHandoutVerticalFirst = 1
    End Enum

    Public Enum PpPrintOutputType
        ppPrintOutputSlides = 1
    End Enum

    Public Enum PpPrintColorType
        ppPrintColor = 1
    End Enum

End Namespace
