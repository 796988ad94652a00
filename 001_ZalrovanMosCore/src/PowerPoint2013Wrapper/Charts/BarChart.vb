' Wraps a bar chart and its series into a tree of wrappers built eagerly at construction time. The
' chart turns every direct series child into a BarChartSeries. Each series in turn wraps its first
' series text, category data and values children, handing the same document and slide down to
' each. Properties only return what the constructors captured, so the tree reflects the XML as it
' was when the chart wrapper was created.
Imports System.Collections.Generic
Imports System.Linq

Namespace PowerPoint2013Wrapper.Charts
	Public Class BarChart
		Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.Charts.BarChart)

		Private ReadOnly _slide As Presentation.Slide
		Private ReadOnly _barChartSeries As IEnumerable(Of BarChartSeries)

		Public Sub New(document As PresentationDocument, slide As Presentation.Slide, src As DocumentFormat.OpenXml.Drawing.Charts.BarChart)
			MyBase.New(document, src)
			_slide = slide
			' ToList takes a snapshot in document order, then ConvertAll maps each element; a
			' chart with no series yields an empty list, never Nothing.
			_barChartSeries = src.Elements(Of DocumentFormat.OpenXml.Drawing.Charts.BarChartSeries)().ToList().ConvertAll(Of BarChartSeries)(Function(s) New BarChartSeries(document, slide, s))
		End Sub

		Public ReadOnly Property BarChartSeries As IEnumerable(Of BarChartSeries)
			Get
				Return _barChartSeries
			End Get
		End Property
	End Class

	Public Class BarChartSeries
		Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.Charts.BarChartSeries)

		Private ReadOnly _slide As Presentation.Slide
		Private ReadOnly _seriesText As SeriesText
		Private ReadOnly _categoryAxisData As CategoryAxisData
		Private ReadOnly _values As Values

		Public Sub New(document As PresentationDocument, slide As Presentation.Slide, src As DocumentFormat.OpenXml.Drawing.Charts.BarChartSeries)
			MyBase.New(document, src)
			_slide = slide

            ' Each child is looked up among direct children only; a missing one leaves its field
            ' Nothing, which the matching property then returns.
            If src.Elements(Of DocumentFormat.OpenXml.Drawing.Charts.SeriesText)().FirstOrDefault() IsNot Nothing Then
                _seriesText = New SeriesText(document, slide, src.Elements(Of DocumentFormat.OpenXml.Drawing.Charts.SeriesText)().FirstOrDefault())
            End If

            If src.Elements(Of DocumentFormat.OpenXml.Drawing.Charts.CategoryAxisData)().FirstOrDefault() IsNot Nothing Then
                _categoryAxisData = New CategoryAxisData(document, slide, src.Elements(Of DocumentFormat.OpenXml.Drawing.Charts.CategoryAxisData)().FirstOrDefault())
            End If

            If src.Elements(Of DocumentFormat.OpenXml.Drawing.Charts.Values)().FirstOrDefault() IsNot Nothing Then
                _values = New Values(document, slide, src.Elements(Of DocumentFormat.OpenXml.Drawing.Charts.Values)().FirstOrDefault())
            End If

        End Sub

        Public ReadOnly Property SeriesText As SeriesText
			Get
				Return _seriesText
			End Get
		End Property

        Public ReadOnly Property CategoryAxisData As CategoryAxisData
            Get
                Return _categoryAxisData
            End Get
        End Property

        Public ReadOnly Property Values As Values
            Get
                Return _values
            End Get
        End Property
    End Class
End Namespace
