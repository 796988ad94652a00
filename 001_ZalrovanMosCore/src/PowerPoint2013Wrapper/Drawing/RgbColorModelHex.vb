Namespace PowerPoint2013Wrapper.Drawing

    ''' <summary>
    ''' Wraps an sRGB hex colour (a:srgbClr).
    ''' </summary>
    Public Class RgbColorModelHex
        Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.RgbColorModelHex)

        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Drawing.RgbColorModelHex)
            MyBase.New(document, source)
        End Sub
    End Class

End Namespace
