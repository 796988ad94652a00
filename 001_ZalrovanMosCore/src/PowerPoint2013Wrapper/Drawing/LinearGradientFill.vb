Namespace PowerPoint2013Wrapper.Drawing

    ''' <summary>
    ''' Wraps a linear gradient (a:lin).
    ''' </summary>
    Public Class LinearGradientFill
        Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.LinearGradientFill)

        ''' <summary>
        ''' Forwards the document and a:lin element to the base Wrapper, which exposes them as
        ''' Document and Source.
        ''' </summary>
        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Drawing.LinearGradientFill)
            MyBase.New(document, source)
        End Sub
    End Class

End Namespace
