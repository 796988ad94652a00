Namespace PowerPoint2013Wrapper.Drawing

    ''' <summary>
    ''' Wraps an override colour mapping (a:overrideClrMapping).
    ''' </summary>
    Public Class OverrideColorMapping
        Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.OverrideColorMapping)

        ''' <summary>
        ''' Forwards the document and a:overrideClrMapping element to the base Wrapper, which
        ''' exposes them as Document and Source.
        ''' </summary>
        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Drawing.OverrideColorMapping)
            MyBase.New(document, source)
        End Sub
    End Class

End Namespace
