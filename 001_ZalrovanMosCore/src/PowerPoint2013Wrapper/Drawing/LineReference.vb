Namespace PowerPoint2013Wrapper.Drawing

    ''' <summary>
    ''' Wraps a style line reference (a:lnRef).
    ''' </summary>
    Public Class LineReference
        Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.LineReference)

        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Drawing.LineReference)
            MyBase.New(document, source)
        End Sub
    End Class

End Namespace
