' Turns a shape tree into a list of Shape wrappers, built from a slide, a notes slide or common
' slide data. Each constructor passes the owner's shape tree to the list base and records the
' owner. It then adds one Shape for every direct shape child, in document order, and finally wraps
' the direct picture children. Shapes and pictures nested inside group shapes aren't collected.
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Presentation
Imports Zalrovan.Mos.Core.PowerPoint2013Wrapper

Namespace PowerPoint2013Wrapper.Presentation
    Public Class ShapeTree
        Inherits ListWrapper(Of DocumentFormat.OpenXml.Presentation.ShapeTree, Shape)
        Private ReadOnly _slide As Slide
        Private ReadOnly _notesSlide As NotesSlide
        Private ReadOnly _commonSlideData As CommonSlideData
        ''' <summary>
        ''' Stays Nothing rather than empty when the tree has no picture children, so callers of
        ''' Pictures must check for Nothing.
        ''' </summary>
        Private ReadOnly _pictures As List(Of Picture)

        Public ReadOnly Property Pictures As IEnumerable(Of Picture)
            Get
                Return _pictures
            End Get
        End Property

        ''' <summary>
        ''' The slide must already have common slide data holding a shape tree, because the base
        ''' constructor is handed that tree before anything else runs.
        ''' </summary>
        Public Sub New(document As PresentationDocument, slide As Slide)
            MyBase.New(document, slide.Source.CommonSlideData.ShapeTree)
            _slide = slide
            Initialize(slide)
            ' Pictures are wrapped once here; pictures added to the tree later won't appear in
            ' Pictures.
            If Source.Elements(Of DocumentFormat.OpenXml.Presentation.Picture)().Count > 0 Then
                _pictures = New List(Of Picture)()
                For Each p In Source.Elements(Of DocumentFormat.OpenXml.Presentation.Picture)()
                    _pictures.Add(New Picture(document, p))
                Next
            End If
        End Sub

        Public Sub New(document As PresentationDocument, notesSlide As NotesSlide)
            MyBase.New(document, notesSlide.Source.CommonSlideData.ShapeTree)
            _notesSlide = notesSlide
            Initialize(notesSlide)
            If Source.Elements(Of DocumentFormat.OpenXml.Presentation.Picture)().Count > 0 Then
                _pictures = New List(Of Picture)()
                For Each p In Source.Elements(Of DocumentFormat.OpenXml.Presentation.Picture)()
                    _pictures.Add(New Picture(document, p))
                Next
            End If
        End Sub

        Public Sub New(document As PresentationDocument, commonSlideData As CommonSlideData)
            MyBase.New(document, commonSlideData.Source.ShapeTree)
            _commonSlideData = commonSlideData
            Initialize(commonSlideData)
            If Source.Elements(Of DocumentFormat.OpenXml.Presentation.Picture)().Count > 0 Then
                _pictures = New List(Of Picture)()
                For Each p In Source.Elements(Of DocumentFormat.OpenXml.Presentation.Picture)()
                    _pictures.Add(New Picture(document, p))
                Next
            End If
        End Sub
        
        ''' <summary>
        ''' The overload is chosen by owner type, so each Shape records the same owner as the tree
        ''' that built it.
        ''' </summary>
        Private Sub Initialize(slide As Slide)
            For Each sp In Source.Elements(Of DocumentFormat.OpenXml.Presentation.Shape)
                Add(New Shape(Document, slide, sp))
            Next
        End Sub

        Private Sub Initialize(notesSlide As NotesSlide)
            For Each sp In Source.Elements(Of DocumentFormat.OpenXml.Presentation.Shape)
                Add(New Shape(Document, notesSlide, sp))
            Next
        End Sub

        Private Sub Initialize(commonSlideData As CommonSlideData)
            For Each sp In Source.Elements(Of DocumentFormat.OpenXml.Presentation.Shape)
                Add(New Shape(Document, commonSlideData, sp))
            Next
        End Sub

        ''' <summary>
        ''' Non-placeholder shapes have a Nothing PlaceHolderType and never match. A placeholder
        ''' with no type attribute matches PlaceholderValues.Object.
        ''' </summary>
        Public Function GetByPlaceHolderType(type As PlaceholderValues) As IEnumerable(Of Shape)
            Return Me.Where(Function(s) s.PlaceHolderType.Equals(type))
        End Function
        
    End Class
End Namespace
