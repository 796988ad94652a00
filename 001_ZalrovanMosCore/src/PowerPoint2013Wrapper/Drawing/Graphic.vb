' Wraps the content of a DrawingML graphic and carries the owning slide along, so that its
' GraphicData can resolve charts through that slide's part relationships.
Imports Zalrovan.Mos.Core.PowerPoint2013Wrapper.Presentation
Namespace PowerPoint2013Wrapper.Drawing

    Public Class Graphic
        Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.Graphic)

        Private ReadOnly _slide As Slide
        Private ReadOnly _graphicData As GraphicData

        Public Sub New(document As PresentationDocument, slide As Slide, source As DocumentFormat.OpenXml.Drawing.Graphic)
            MyBase.New(document, source)

            _slide = slide

            ' Built eagerly. With no GraphicData child the property stays Nothing.
            If source.GraphicData IsNot Nothing Then _graphicData = New GraphicData(document, slide, source.GraphicData)
        End Sub

        Public ReadOnly Property GraphicData As GraphicData
            Get
                Return _graphicData
            End Get
        End Property

    End Class

End Namespace
