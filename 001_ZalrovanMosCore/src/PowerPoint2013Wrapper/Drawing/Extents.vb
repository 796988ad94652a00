Namespace PowerPoint2013Wrapper.Drawing

    ''' <summary>
    ''' Wraps the extents (a:ext).
    ''' </summary>
    Public Class Extents
        Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.Extents)

        ''' <summary>
        ''' Passes the document and a:ext element to the base Wrapper; this class declares nothing
        ''' else.
        ''' </summary>
        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Drawing.Extents)
            MyBase.New(document, source)
        End Sub
    End Class

End Namespace
