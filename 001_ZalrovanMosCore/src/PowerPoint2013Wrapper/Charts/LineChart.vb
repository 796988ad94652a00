' Wraps a line chart and its series, mirroring the bar chart wrappers but adding data labels on
' the chart and a marker on each series. Series are converted eagerly in the constructor, in
' document order. Each series captures its first series text, category data, values and marker
' children at construction. Data labels are the one lazily built member, looked up on first read
' and cached. The same document and slide are passed down to every series and its data wrappers;
' Marker receives only the document.
Imports System.Collections.Generic
Imports System.Linq

Namespace PowerPoint2013Wrapper.Charts
	Public Class LineChart
		Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.Charts.LineChart)
		Private ReadOnly _slide As Presentation.Slide
		Private ReadOnly _lineChartSeries As IEnumerable(Of LineChartSeries)

		Public Sub New(document As PresentationDocument, slide As Presentation.Slide, src As DocumentFormat.OpenXml.Drawing.Charts.LineChart)
			MyBase.New(document, src)
			_slide = slide
			' Snapshot of the direct series children: later edits to the XML are not reflected,
			' and a chart without series gives an empty list.
			_lineChartSeries = src.Elements(Of DocumentFormat.OpenXml.Drawing.Charts.LineChartSeries)().ToList().ConvertAll(Of LineChartSeries)(Function(s) New LineChartSeries(document, slide, s))
		End Sub

		Public ReadOnly Property LineChartSeries As IEnumerable(Of LineChartSeries)
			Get
				Return _lineChartSeries
			End Get
		End Property

        Private _dataLabels As DataLabels
        Public ReadOnly Property DataLabels As DataLabels
            Get
                ' Only the first direct DataLabels child counts, and Nothing is returned without
                ' caching when it is absent.
                If Source.GetFirstChild(Of DocumentFormat.OpenXml.Drawing.Charts.DataLabels)() Is Nothing Then Return Nothing
                If _dataLabels Is Nothing Then _dataLabels = New DataLabels(Document, Source.GetFirstChild(Of DocumentFormat.OpenXml.Drawing.Charts.DataLabels)())
                Return _dataLabels
            End Get
        End Property
    End Class

	Public Class LineChartSeries
		Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.Charts.LineChartSeries)
		Private ReadOnly _slide As Presentation.Slide
		Private ReadOnly _seriesText As SeriesText
        Private ReadOnly _categoryAxisData As CategoryAxisData
        Private ReadOnly _values As Values
		Private ReadOnly _marker As Marker

		Public Sub New(document As PresentationDocument, slide As Presentation.Slide, src As DocumentFormat.OpenXml.Drawing.Charts.LineChartSeries)
			MyBase.New(document, src)
			_slide = slide

            ' Each lookup scans direct children and wraps the first match; any missing child
            ' leaves its field and property Nothing.
            If src.Elements(Of DocumentFormat.OpenXml.Drawing.Charts.SeriesText)().FirstOrDefault() IsNot Nothing Then
                _seriesText = New SeriesText(document, slide, src.Elements(Of DocumentFormat.OpenXml.Drawing.Charts.SeriesText)().FirstOrDefault())
            End If
            If src.Elements(Of DocumentFormat.OpenXml.Drawing.Charts.CategoryAxisData)().FirstOrDefault() IsNot Nothing Then
                _categoryAxisData = New CategoryAxisData(document, slide, src.Elements(Of DocumentFormat.OpenXml.Drawing.Charts.CategoryAxisData)().FirstOrDefault())
            End If
            If src.Elements(Of DocumentFormat.OpenXml.Drawing.Charts.Values)().FirstOrDefault() IsNot Nothing Then
                _values = New Values(document, slide, src.Elements(Of DocumentFormat.OpenXml.Drawing.Charts.Values)().FirstOrDefault())
            End If
            ' The marker is wrapped without the slide, because the Marker constructor takes only
            ' the document.
            If src.Elements(Of DocumentFormat.OpenXml.Drawing.Charts.Marker)().FirstOrDefault() IsNot Nothing Then
				_marker = New Marker(document, src.Elements(Of DocumentFormat.OpenXml.Drawing.Charts.Marker)().FirstOrDefault())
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

        ''' <summary>
        ''' Nothing when the series has no marker element.
        ''' </summary>
        Public ReadOnly Property Marker As Marker
			Get
                Return _marker
			End Get
		End Property
	End Class
End Namespace
