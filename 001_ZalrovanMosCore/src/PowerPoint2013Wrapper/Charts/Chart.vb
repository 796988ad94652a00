' Wraps a chart element and the chart space that holds it. Chart builds its plot area wrapper in
' the constructor but creates the legend wrapper lazily on first read, while the title is handed
' out as the raw SDK element. ChartSpace wraps the SDK chart part it belongs to, but only when the
' space contains a chart child.
Imports System.Linq

Namespace PowerPoint2013Wrapper.Charts
	Public Class Chart
		Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.Charts.Chart)
		Private ReadOnly _slide As Presentation.Slide
		Private ReadOnly _chartDrawing As DocumentFormat.OpenXml.Packaging.ChartDrawingPart

		Public Sub New(document As PresentationDocument, slide As Presentation.Slide, src As DocumentFormat.OpenXml.Drawing.Charts.Chart)
			MyBase.New(document, src)
			_slide = slide
            ' The plot area is wrapped once here; a chart without one leaves PlotArea returning
            ' Nothing for the wrapper's lifetime.
            If src.PlotArea IsNot Nothing Then
                _plotArea = New PlotArea(document, slide, src.PlotArea)
            End If
        End Sub

        Public ReadOnly Property Title As DocumentFormat.OpenXml.Drawing.Charts.Title
            Get
                Return Source.Title
            End Get
        End Property

        Private ReadOnly _plotArea As PlotArea

        Public ReadOnly Property PlotArea As PlotArea
            Get
                Return _plotArea
            End Get
        End Property


        Private _legend As Legend
        Public ReadOnly Property Legend As Legend
            Get
                ' Checked before the cache, so a chart with no legend returns Nothing without
                ' building a wrapper.
                If Source.Legend Is Nothing Then Return Nothing
                If _legend Is Nothing Then _legend = New Legend(Document, Source.Legend)
                Return _legend
            End Get
        End Property
    End Class

    Public Class ChartSpace
        Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.Charts.ChartSpace)

        Private ReadOnly _slide As Presentation.Slide
        Private ReadOnly _chartPart As Zalrovan.Mos.Core.PowerPoint2013Wrapper.OpenXml.Packaging.ChartPart
        Public Sub New (document As PresentationDocument, slide As Zalrovan.Mos.Core.PowerPoint2013Wrapper.Presentation.Slide, src As DocumentFormat.OpenXml.Drawing.Charts.ChartSpace)
            MyBase.New(document, src)
            _slide=slide
            ' The chart child only decides whether to build; the wrapper itself is built from
            ' src.ChartPart, the part this chart space belongs to.
            If src.Elements(Of DocumentFormat.OpenXml.Drawing.Charts.Chart)().FirstOrDefault() IsNot Nothing Then
                _chartPart = New Zalrovan.Mos.Core.PowerPoint2013Wrapper.OpenXml.Packaging.ChartPart(document,slide, src.ChartPart)
            End If
        End Sub

        Public ReadOnly Property ChartPart as Zalrovan.Mos.Core.PowerPoint2013Wrapper.OpenXml.Packaging.ChartPart
            Get
                Return _chartPart
            End Get
        End Property
    End Class
End Namespace
