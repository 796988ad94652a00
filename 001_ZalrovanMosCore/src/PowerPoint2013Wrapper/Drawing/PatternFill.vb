Namespace PowerPoint2013Wrapper.Drawing

    ''' <summary>
    ''' Wraps a pattern fill (a:pattFill).
    ''' </summary>
    Public Class PatternFill
        Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.PatternFill)

        ''' <summary>
        ''' Forwards the document and a:pattFill element to the base Wrapper, which exposes them as
        ''' Document and Source.
        ''' </summary>
        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Drawing.PatternFill)
            MyBase.New(document, source)
        End Sub
    End Class

End Namespace
