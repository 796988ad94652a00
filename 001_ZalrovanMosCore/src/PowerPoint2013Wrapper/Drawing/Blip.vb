Namespace PowerPoint2013Wrapper.Drawing

    ''' <summary>
    ''' Wraps a picture reference (a:blip).
    ''' </summary>
    Public Class Blip
        Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.Blip)

        ''' <summary>
        ''' Passes the document and a:blip element to the base Wrapper, which exposes them as
        ''' Document and Source.
        ''' </summary>
        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Drawing.Blip)
            MyBase.New(document, source)
        End Sub
    End Class

End Namespace
