Imports C = DocumentFormat.OpenXml.Drawing.Charts

Namespace PowerPoint2013Wrapper.Charts
    ''' <summary>
    ''' Wraps a 3-D pie chart (c:pie3DChart).
    ''' </summary>
    Public Class Pie3DChart
        Inherits Wrapper(Of C.Pie3DChart)

        ''' <summary>
        ''' The slide that holds this chart, set once in the constructor and read-only afterwards.
        ''' </summary>
        Private ReadOnly _slide As Presentation.Slide

        ''' <summary>
        ''' Hands the document and c:pie3DChart element to the base Wrapper, then records the slide
        ''' beside them.
        ''' </summary>
        Public Sub New(document As PresentationDocument, slide As Presentation.Slide, source As C.Pie3DChart)
            MyBase.New(document, source)
            _slide = slide
        End Sub
    End Class
End Namespace
