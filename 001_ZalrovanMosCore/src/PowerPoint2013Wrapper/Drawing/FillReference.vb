Namespace PowerPoint2013Wrapper.Drawing

    ''' <summary>
    ''' Wraps a style fill reference (a:fillRef).
    ''' </summary>
    Public Class FillReference
        Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.FillReference)

        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Drawing.FillReference)
            MyBase.New(document, source)
        End Sub
    End Class

End Namespace
