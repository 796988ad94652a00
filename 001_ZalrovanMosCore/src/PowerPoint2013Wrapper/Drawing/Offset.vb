Namespace PowerPoint2013Wrapper.Drawing

    ''' <summary>
    ''' Wraps an offset (a:off).
    ''' </summary>
    Public Class Offset
        Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.Offset)

        ''' <summary>
        ''' Hands the document and a:off element to the base Wrapper; this class declares nothing
        ''' else.
        ''' </summary>
        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Drawing.Offset)
            MyBase.New(document, source)
        End Sub
    End Class

End Namespace
