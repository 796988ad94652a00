Imports C = DocumentFormat.OpenXml.Drawing.Charts

Namespace PowerPoint2013Wrapper.Charts
    ''' <summary>
    ''' Wraps a pie chart (c:pieChart).
    ''' </summary>
    Public Class PieChart
        Inherits Wrapper(Of C.PieChart)

        ''' <summary>
        ''' The slide that holds this chart, fixed at construction so the wrapper keeps its slide
        ''' with its package.
        ''' </summary>
        Private ReadOnly _slide As Presentation.Slide

        ''' <summary>
        ''' The base Wrapper receives the document and c:pieChart element, and the slide is stored
        ''' here afterwards.
        ''' </summary>
        Public Sub New(document As PresentationDocument, slide As Presentation.Slide, source As C.PieChart)
            MyBase.New(document, source)
            _slide = slide
        End Sub
    End Class
End Namespace
