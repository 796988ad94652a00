Imports C = DocumentFormat.OpenXml.Drawing.Charts

Namespace PowerPoint2013Wrapper.Charts
    ''' <summary>
    ''' Wraps the numbers cached with a chart reference (c:numCache).
    ''' </summary>
    Public Class NumberingCache
        Inherits Wrapper(Of C.NumberingCache)

        Private ReadOnly _slide As Presentation.Slide

        Public Sub New(document As PresentationDocument, slide As Presentation.Slide, source As C.NumberingCache)
            MyBase.New(document, source)
            _slide = slide
        End Sub
    End Class
End Namespace
