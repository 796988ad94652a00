' Wraps a chart color style part and, once at construction, wraps its ColorStyle root, passing the
' document and the owning slide on to the ColorStyle wrapper.
Imports DocumentFormat.OpenXml.Packaging
Imports Zalrovan.Mos.Core.PowerPoint2013Wrapper.Presentation

Namespace PowerPoint2013Wrapper.OpenXml.Packaging
    Public Class ChartColorStylePart
        Inherits Wrapper(Of DocumentFormat.OpenXml.Packaging.ChartColorStylePart)

        Private ReadOnly _slide As Slide
        Private ReadOnly _colorStyle As Charts.ColorStyle

        Sub New(document As PresentationDocument, slide As Slide, source As DocumentFormat.OpenXml.Packaging.ChartColorStylePart)
            MyBase.New(document, source)
            ' A part without a ColorStyle root leaves ColorStyle as Nothing, and the wrapper is
            ' never rebuilt afterward.
            If source.ColorStyle IsNot Nothing Then
                _colorStyle = New Charts.ColorStyle(document, slide, source.ColorStyle)
            End If
        End Sub

        Public ReadOnly Property ColorStyle As Charts.ColorStyle
            Get
                Return _colorStyle
            End Get
        End Property
    End Class
End Namespace
