Namespace PowerPoint2013Wrapper.Drawing

    ''' <summary>
    ''' Wraps an outline (a:ln).
    ''' </summary>
    Public Class Outline
        Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.Outline)

        ''' <summary>
        ''' Passes the document and a:ln element to the base Wrapper, exposed there as Document and
        ''' Source.
        ''' </summary>
        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Drawing.Outline)
            MyBase.New(document, source)
        End Sub
    End Class

End Namespace
