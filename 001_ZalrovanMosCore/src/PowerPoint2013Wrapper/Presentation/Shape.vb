' Wraps a shape element that belongs to a slide, a notes slide or common slide data. It records
' whichever owner built it and pre-wraps its text body. Other child wrappers (non-visual
' properties, shape properties, style) are created on first read and cached, with Nothing returned
' while their element is absent. Text comes in three scopes: the element's whole inner text, the
' joined first text of each run in the text body, and a per-run list covering runs anywhere in the
' shape. Placeholder type and the text-box flag read optional attributes and fall back to defaults
' when they are absent.
Imports System.Text
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Drawing
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Presentation
Imports Zalrovan.Mos.Core.PowerPoint2013Wrapper.Presentation
Imports Zalrovan.Mos.Core.PowerPoint2013Wrapper.Drawing

Namespace PowerPoint2013Wrapper.Presentation
    Public Class Shape
        Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.Shape)
        ''' <summary>
        ''' Only one of these three owner fields is set, by whichever constructor ran; the others
        ''' stay Nothing, so Slide is Nothing for notes-slide and common-slide-data shapes.
        ''' </summary>
        Private ReadOnly _slide As Slide
        Private ReadOnly _notesSlide As NotesSlide
        Private ReadOnly _commonSlideData As CommonSlideData
        Private ReadOnly _textBody As TextBody
        Private _nonVisualShapeProperties As NonVisualShapeProperties
        Private _shapeProperties As ShapeProperties
        Private _shapeStyle As ShapeStyle
        
        Public ReadOnly Property Slide As Slide
            Get
                Return _slide
            End Get
        End Property

        Public ReadOnly Property CommonSlideData As CommonSlideData
            Get
                Return _commonSlideData
            End Get
        End Property

        Public ReadOnly Property TextBody As TextBody
            Get
                Return _textBody
            End Get
        End Property

        ''' <summary>
        ''' The Nothing check runs on every read, but once a wrapper is cached it keeps pointing to
        ''' the element it was first made from, even if that element is later replaced.
        ''' </summary>
        Public ReadOnly Property NonVisualShapeProperties As NonVisualShapeProperties
            Get
                If Source.NonVisualShapeProperties Is Nothing Then Return Nothing
                If _nonVisualShapeProperties Is Nothing Then _nonVisualShapeProperties = New NonVisualShapeProperties(Document, Source.NonVisualShapeProperties)
                Return _nonVisualShapeProperties
            End Get
        End Property

        Public ReadOnly Property ShapeProperties As ShapeProperties
            Get
                If Source.ShapeProperties Is Nothing Then Return Nothing
                If _shapeProperties Is Nothing Then _shapeProperties = New ShapeProperties(Document, Source.ShapeProperties)
                Return _shapeProperties
            End Get
        End Property

        Public ReadOnly Property ShapeStyle As ShapeStyle
            Get
                If Source.ShapeStyle Is Nothing Then Return Nothing
                If _shapeStyle Is Nothing Then _shapeStyle = New ShapeStyle(Document, Source.ShapeStyle)
                Return _shapeStyle
            End Get
        End Property

        ''' <summary>
        ''' Nothing for a shape that is not a placeholder.
        ''' </summary>
        Public ReadOnly Property PlaceHolderType As PlaceholderValues?
            Get
                If Source.NonVisualShapeProperties Is Nothing Then Return Nothing
                If Source.NonVisualShapeProperties.ApplicationNonVisualDrawingProperties Is Nothing Then Return Nothing
                If Source.NonVisualShapeProperties.ApplicationNonVisualDrawingProperties.PlaceholderShape Is Nothing Then Return Nothing
                ' A placeholder element without a type attribute counts as the standard's default,
                ' an object placeholder.
                If Source.NonVisualShapeProperties.ApplicationNonVisualDrawingProperties.PlaceholderShape.Type Is Nothing Then Return PlaceholderValues.Object
                Return Source.NonVisualShapeProperties.ApplicationNonVisualDrawingProperties.PlaceholderShape.Type.Value
            End Get
        End Property

        Public ReadOnly Property InnerText As String
            Get
                Return Source.InnerText
            End Get
        End Property

        ''' <summary>
        ''' Joins runs with no separator, also across paragraphs: paragraphs "Hello" and "World"
        ''' give "HelloWorld". Only each run's first text child is used, so text outside runs, such
        ''' as fields and breaks, is skipped.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Dim sb As New StringBuilder
                ' A shape with no text body yields an empty string, not Nothing.
                If Source.TextBody Is Nothing Then Return String.Empty
                Dim collection = Source.TextBody.Descendants(Of DocumentFormat.OpenXml.Drawing.Run)()
                For Each r In collection
                    Dim t = r.Elements(Of DocumentFormat.OpenXml.Drawing.Text)().FirstOrDefault
                    If t Is Nothing Then
                    Else
                        sb.Append(t.Text)
                    End If
                    
                Next
                Return sb.ToString
            End Get
        End Property

        ''' <summary>
        ''' Unlike Text, this searches the whole shape element rather than only its text body. It
        ''' keeps one entry per run, including runs whose text is empty.
        ''' </summary>
        Public ReadOnly Property RunTexts As List(Of String)
            Get
                Dim list As New List(Of String)
                ' Descendants includes runs nested inside the text body's paragraphs.
                For Each r In Source.Descendants(Of DocumentFormat.OpenXml.Drawing.Run)()
                    list.Add(r.InnerText)
                Next
                Return list
            End Get
        End Property

        ''' <summary>
        ''' Reads the txBox attribute of the non-visual drawing properties; a missing element or
        ''' attribute at any level gives False.
        ''' </summary>
        Public ReadOnly Property IsTextBox As Boolean
            Get
                If Source.NonVisualShapeProperties Is Nothing Then Return False
                If Source.NonVisualShapeProperties.NonVisualShapeDrawingProperties Is Nothing Then Return False
                If Source.NonVisualShapeProperties.NonVisualShapeDrawingProperties.TextBox Is Nothing Then Return False
                Return Source.NonVisualShapeProperties.NonVisualShapeDrawingProperties.TextBox.Value
            End Get
        End Property

        Public Sub New(document As PresentationDocument, slide As Slide, sp As DocumentFormat.OpenXml.Presentation.Shape)
            MyBase.New(document, sp)
            _slide = slide
            ' Like the other two constructors, this one leaves TextBody as Nothing when the
            ' element is absent.
            If Not Source.TextBody Is Nothing Then
                _textBody = New TextBody(document, Source.TextBody)
            End If
        End Sub

        ''' <summary>
        ''' Same as the slide constructor, except that the notes slide is recorded as the owner.
        ''' </summary>
        Public Sub New(document As PresentationDocument, notesSlide As NotesSlide, sp As DocumentFormat.OpenXml.Presentation.Shape)
            MyBase.New(document, sp)
            _notesSlide = notesSlide
            If Not Source.TextBody Is Nothing Then
                _textBody = New TextBody(document, Source.TextBody)
            End If
        End Sub

        Public Sub New(document As PresentationDocument, commonSlideData As CommonSlideData, sp As DocumentFormat.OpenXml.Presentation.Shape)
            MyBase.New(document, sp)
            _commonSlideData = commonSlideData
            If Not Source.TextBody Is Nothing Then
                _textBody = New TextBody(document, Source.TextBody)
            End If
        End Sub
        
    End Class
End Namespace
