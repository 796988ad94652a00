Namespace PowerPoint2013Wrapper.Drawing

    ''' <summary>
    ''' Wraps a path gradient (a:path).
    ''' </summary>
    Public Class PathGradientFill
        Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.PathGradientFill)

        ''' <summary>
        ''' Hands the document and a:path element to the base Wrapper; this class adds no state of
        ''' its own.
        ''' </summary>
        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Drawing.PathGradientFill)
            MyBase.New(document, source)
        End Sub
    End Class

End Namespace
