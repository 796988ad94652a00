' Wraps a series values element and builds a NumberReference wrapper for its number reference
' child once, at construction, passing on the document and slide.
Imports DocumentFormat.OpenXml.Packaging
Imports C = DocumentFormat.OpenXml.Drawing.Charts

Namespace PowerPoint2013Wrapper.Charts
    Public Class Values
        Inherits Wrapper(Of C.Values)

        Private ReadOnly _slide As Zalrovan.Mos.Core.PowerPoint2013Wrapper.Presentation.Slide
        Private ReadOnly _numberReference As NumberReference

        Public Sub New(document As PresentationDocument, slide As Zalrovan.Mos.Core.PowerPoint2013Wrapper.Presentation.Slide, source As C.Values)
            MyBase.New(document, source)
            _slide = slide
            ' Without a number reference child the property stays Nothing; this wrapper exposes no
            ' other content of the values element.
            If source.NumberReference IsNot Nothing Then
                _numberReference = New NumberReference(document, slide, source.NumberReference)
            End If
        End Sub

        Public ReadOnly Property NumberReference As NumberReference
            Get
                Return _numberReference
            End Get
        End Property

    End Class
End Namespace
