Imports D = DocumentFormat.OpenXml.Drawing.Diagrams

Namespace PowerPoint2013Wrapper.Diagram
    ''' <summary>
    ''' Wraps a diagram point's shape properties (dgm:spPr).
    ''' </summary>
    Public Class ShapeProperties
        Inherits Wrapper(Of D.ShapeProperties)

        Public Sub New(document As PresentationDocument, source As D.ShapeProperties)
            MyBase.New(document, source)
        End Sub
    End Class
End Namespace
