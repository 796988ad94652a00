' Wraps a PowerPoint package opened without edit access. Opening goes through the base
' constructor, and then the presentation, slide and slide master wrappers are built once against
' this instance. Custom properties are wrapped lazily on first request, while the title-like
' properties and the slides are read straight from the package.
Option Explicit On
Option Strict On

Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Presentation

Public Class PresentationDocument
  Inherits OpenXmlDocument

  Private ReadOnly _presentation As PowerPoint2013Wrapper.Presentation.Presentation
  Private ReadOnly _slides As PowerPoint2013Wrapper.Presentation.Slides
  Private ReadOnly _slideMasters As PowerPoint2013Wrapper.Presentation.SlideMasters
  Private _properties As PowerPoint2013Wrapper.CustomProperties.Properties

  Public Sub New(file As System.IO.FileInfo)
    MyBase.New(file)
    ' These run after MyBase.New has opened the package, so the wrappers receive an instance whose
    ' Document is already set.
    _presentation = New PowerPoint2013Wrapper.Presentation.Presentation(Me)
    _slides = New PowerPoint2013Wrapper.Presentation.Slides(Me)
    _slideMasters = New PowerPoint2013Wrapper.Presentation.SlideMasters(Me)

  End Sub

  Protected Overrides Function Open(file As System.IO.FileInfo) As OpenXmlPackage
    ' The False argument opens the package without edit access.
    Return DocumentFormat.OpenXml.Packaging.PresentationDocument.Open(file.FullName, False)
  End Function

  Public Shadows ReadOnly Property Document As DocumentFormat.OpenXml.Packaging.PresentationDocument
    Get
      ' Hides the base property with the typed package. The cast holds because Open returns a
      ' presentation package.
      Return CType(_document, DocumentFormat.OpenXml.Packaging.PresentationDocument)
    End Get
  End Property

  Public ReadOnly Property SlideParts As IEnumerable(Of SlidePart)
    Get
      Return Document.PresentationPart.SlideParts
    End Get
  End Property

  Public ReadOnly Property Slides As PowerPoint2013Wrapper.Presentation.Slides
    Get
      Return _slides
    End Get
  End Property

  Public ReadOnly Property SlideMasters As PowerPoint2013Wrapper.Presentation.SlideMasters
    Get
      Return _slideMasters
    End Get
  End Property

  Public ReadOnly Property Presentation As PowerPoint2013Wrapper.Presentation.Presentation
    Get
      Return _presentation
    End Get
  End Property

  Public ReadOnly Property CustomProperties As PowerPoint2013Wrapper.CustomProperties.Properties
    Get
      ' Returns Nothing when the package has no custom properties part. Otherwise the wrapper is
      ' built on the first call and cached.
      If (Document.CustomFilePropertiesPart Is Nothing) Then
        Return Nothing
      End If
      If (_properties Is Nothing) Then
        _properties = New PowerPoint2013Wrapper.CustomProperties.Properties(Me, Document.CustomFilePropertiesPart.Properties)
      End If
      Return _properties
    End Get
  End Property

  Public ReadOnly Property Title As String
    Get
      Return Document.PackageProperties.Title
    End Get
  End Property

  Public ReadOnly Property Keywords As String
    Get
      Return Document.PackageProperties.Keywords
    End Get
  End Property

  Public ReadOnly Property Comment As String
    Get
      ' Comment maps to the package Description, and SubTitle below maps to Subject.
      Return Document.PackageProperties.Description
    End Get
  End Property

  Public ReadOnly Property SubTitle As String
    Get
      Return Document.PackageProperties.Subject
    End Get
  End Property

  Public ReadOnly Property Category As String
    Get
      Return Document.PackageProperties.Category
    End Get
  End Property

  Public Function GetSlide(slideIndex As Integer) As Slide
    Dim presPart As DocumentFormat.OpenXml.Packaging.PresentationPart = Document.PresentationPart
    If (presPart Is Nothing) Then
      Return Nothing
    End If
    Dim parts As IEnumerable(Of SlidePart) = presPart.SlideParts
    ' The index is zero-based. With 3 slides, index 3 gives 3 < 4 and returns Nothing, while index
    ' 2 returns the root of the third part in enumeration order.
    If (parts.Count < slideIndex + 1) Then
      Return Nothing
    End If
    Dim targetSlidePart As SlidePart = parts(slideIndex)
    ' The slide part's root element is returned cast to Slide, not wrapped.
    Return CType(targetSlidePart.RootElement, Slide)
  End Function

  Public Enum CompareType
    Equals = 1
    [Like] = 2
  End Enum
End Class
