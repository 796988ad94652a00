Imports D = DocumentFormat.OpenXml.Drawing.Diagrams

Namespace PowerPoint2013Wrapper.Diagram
    ''' <summary>
    ''' Wraps the relationship ids (dgm:relIds) that tie a SmartArt graphic frame to its diagram
    ''' parts, together with the slide that holds it.
    ''' </summary>
    Public Class RelationshipIds
        Inherits Wrapper(Of D.RelationshipIds)

        Private ReadOnly _slide As Presentation.Slide

        Public Sub New(document As PresentationDocument, slide As Presentation.Slide, source As D.RelationshipIds)
            MyBase.New(document, source)
            _slide = slide
        End Sub
    End Class
End Namespace
