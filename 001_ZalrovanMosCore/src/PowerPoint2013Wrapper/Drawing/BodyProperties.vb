Namespace PowerPoint2013Wrapper.Drawing

    ''' <summary>
    ''' Wraps the body properties of a text body (a:bodyPr).
    ''' </summary>
    Public Class BodyProperties
        Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.BodyProperties)

        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Drawing.BodyProperties)
            MyBase.New(document, source)
        End Sub
    End Class

End Namespace
