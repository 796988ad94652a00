Imports Zalrovan.Mos.Core.PowerPoint2013Wrapper.Presentation

Namespace PowerPoint2013Wrapper.OpenXml.Packaging

    ''' <summary>
    ''' Wraps the package part a chart space was loaded from, together with the slide that holds
    ''' the chart.
    ''' </summary>
    Public Class ChartPart
        Inherits Wrapper(Of DocumentFormat.OpenXml.Packaging.ChartPart)

        Private ReadOnly _slide As Slide

        Sub New(document As PresentationDocument, slide As Slide, source As DocumentFormat.OpenXml.Packaging.ChartPart)
            MyBase.New(document, source)
            _slide = slide
        End Sub
    End Class
End Namespace
