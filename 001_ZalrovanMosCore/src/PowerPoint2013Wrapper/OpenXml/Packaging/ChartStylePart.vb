' Wraps a chart style part, creating a ChartStyle wrapper for its cs:chartStyle root once, in the
' constructor, together with the document and the owning slide.
Imports DocumentFormat.OpenXml.Packaging
Imports Zalrovan.Mos.Core.PowerPoint2013Wrapper.Presentation

Namespace PowerPoint2013Wrapper.OpenXml.Packaging

    Public Class ChartStylePart
        Inherits Wrapper(Of DocumentFormat.OpenXml.Packaging.ChartStylePart)

        Private ReadOnly _slide As Slide
        Private ReadOnly _chartStyle As Charts.ChartStyle

        Sub New(document As PresentationDocument, slide As Slide, source As DocumentFormat.OpenXml.Packaging.ChartStylePart)
            MyBase.New(document, source)
            ' Without that root, ChartStyle returns Nothing; the wrapper is never rebuilt
            ' afterward.
            If source.ChartStyle IsNot Nothing Then
                _chartStyle = New Charts.ChartStyle(document, slide, source.ChartStyle)
            End If
        End Sub

        ''' <summary>
        ''' <cs:chartStyle>
        ''' </summary>
        Public ReadOnly Property ChartStyle As Charts.ChartStyle
            Get
                Return _chartStyle
            End Get
        End Property
    End Class
End Namespace
