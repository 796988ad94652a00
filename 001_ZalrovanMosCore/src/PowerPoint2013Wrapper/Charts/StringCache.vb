Imports C = DocumentFormat.OpenXml.Drawing.Charts

Namespace PowerPoint2013Wrapper.Charts
    ''' <summary>
    ''' Wraps the string values cached with a chart reference (c:strCache).
    ''' </summary>
    Public Class StringCache
        Inherits Wrapper(Of C.StringCache)

        Private ReadOnly _slide As Presentation.Slide

        Public Sub New(document As PresentationDocument, slide As Presentation.Slide, source As C.StringCache)
            MyBase.New(document, source)
            _slide = slide
        End Sub
    End Class
End Namespace
