' Base classes that tie a wrapper to the PresentationDocument it came from. Wrapper(Of T) also
' keeps the underlying element as Source, while VirtualWrapper keeps only the document.
Option Explicit On
Option Strict On
Namespace PowerPoint2013Wrapper
  Public MustInherit Class VirtualWrapper
    Private ReadOnly _document As PresentationDocument
    Public Sub New(document As PresentationDocument)
      _document = document
    End Sub
    Public ReadOnly Property Document As PresentationDocument
      Get
        Return _document
      End Get
    End Property
  End Class
  Public MustInherit Class Wrapper(Of T)
    Private ReadOnly _document As PresentationDocument
    Private ReadOnly _source As T
    ''' <summary>
    ''' Both values are stored as given, and neither is checked for Nothing.
    ''' </summary>
    Public Sub New(document As PresentationDocument, source As T)
      _document = document
      _source = source
    End Sub
    Public ReadOnly Property Document As PresentationDocument
      Get
        Return _document
      End Get
    End Property
    Public ReadOnly Property Source As T
      Get
        Return _source
      End Get
    End Property
  End Class
End Namespace
