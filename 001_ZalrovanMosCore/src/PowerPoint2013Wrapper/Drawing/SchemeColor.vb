Namespace PowerPoint2013Wrapper.Drawing

    ''' <summary>
    ''' Wraps a scheme colour (a:schemeClr).
    ''' </summary>
    Public Class SchemeColor
        Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.SchemeColor)

        ''' <summary>
        ''' Forwards the document and a:schemeClr element to the base Wrapper, which exposes them as
        ''' Document and Source.
        ''' </summary>
        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Drawing.SchemeColor)
            MyBase.New(document, source)
        End Sub
    End Class

End Namespace
