Namespace PowerPoint2013Wrapper.Drawing

    ''' <summary>
    ''' Wraps a source rectangle (a:srcRect).
    ''' </summary>
    Public Class SourceRectangle
        Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.SourceRectangle)

        ''' <summary>
        ''' Passes the document and a:srcRect element to the base Wrapper, which exposes them as
        ''' Document and Source.
        ''' </summary>
        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Drawing.SourceRectangle)
            MyBase.New(document, source)
        End Sub
    End Class

End Namespace
