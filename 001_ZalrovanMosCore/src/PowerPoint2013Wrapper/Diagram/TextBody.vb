Imports D = DocumentFormat.OpenXml.Drawing.Diagrams

Namespace PowerPoint2013Wrapper.Diagram
    ''' <summary>
    ''' Wraps a diagram point's text body (dgm:t).
    ''' </summary>
    Public Class TextBody
        Inherits Wrapper(Of D.TextBody)

        Public Sub New(document As PresentationDocument, source As D.TextBody)
            MyBase.New(document, source)
        End Sub
    End Class
End Namespace
