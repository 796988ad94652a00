' Wraps a series name element and builds a StringReference wrapper for its string reference child
' once, at construction, passing the document and slide along.
Imports DocumentFormat.OpenXml.Packaging
Imports C = DocumentFormat.OpenXml.Drawing.Charts

Namespace PowerPoint2013Wrapper.Charts
    Public Class SeriesText
        Inherits Wrapper(Of C.SeriesText)

        Private ReadOnly _slide As Zalrovan.Mos.Core.PowerPoint2013Wrapper.Presentation.Slide
        Private ReadOnly _stringReference As StringReference

        Public Sub New(document As PresentationDocument, slide As Zalrovan.Mos.Core.PowerPoint2013Wrapper.Presentation.Slide, source As C.SeriesText)
            MyBase.New(document, source)
            _slide = slide
            ' Without a string reference child the property stays Nothing; this wrapper exposes no
            ' other content of the element.
            If source.StringReference IsNot Nothing Then
                _stringReference = New StringReference(document, slide, source.StringReference)
            End If

        End Sub

        Public ReadOnly Property StringReference As StringReference
            Get
                Return _stringReference
            End Get
        End Property

    End Class
End Namespace
