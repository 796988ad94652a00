Namespace PowerPoint2013Wrapper.Drawing

    ''' <summary>
    ''' Wraps a solid fill (a:solidFill).
    ''' </summary>
    Public Class SolidFill
        Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.SolidFill)

        ''' <summary>
        ''' Hands the document and a:solidFill element to the base Wrapper; this class adds no state
        ''' of its own.
        ''' </summary>
        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Drawing.SolidFill)
            MyBase.New(document, source)
        End Sub
    End Class

End Namespace
