' Holds a user shapes element together with its document and slide. It exposes nothing beyond what
' the base wrapper provides.
Imports DocumentFormat.OpenXml.Packaging
Imports C = DocumentFormat.OpenXml.Drawing.Charts

Namespace PowerPoint2013Wrapper.Charts

    Public Class UserShapes
        Inherits Wrapper(Of C.UserShapes)

        Private ReadOnly _slide As Zalrovan.Mos.Core.PowerPoint2013Wrapper.Presentation.Slide

        Public Sub New(document As PresentationDocument, slide As Zalrovan.Mos.Core.PowerPoint2013Wrapper.Presentation.Slide, source As C.UserShapes)
            MyBase.New(document, source)
            _slide = slide
        End Sub

    End Class

End Namespace
