' Exposes the chart-type children of a plot area (line, bar, pie and 3-D pie) as wrapper objects
' created on first access and then reused. Each getter looks up the first matching child in the
' live XML on every call. If a chart is removed from the source, the property returns Nothing even
' when a wrapper was cached. A cached wrapper keeps pointing at the element it was built from. The
' slide given to the constructor is passed on to each chart wrapper.
Imports DocumentFormat.OpenXml.Packaging
Imports C = DocumentFormat.OpenXml.Drawing.Charts

Namespace PowerPoint2013Wrapper.Charts
    Public Class PlotArea
        Inherits Wrapper(Of C.PlotArea)

        Private ReadOnly _slide As Zalrovan.Mos.Core.PowerPoint2013Wrapper.Presentation.Slide

        Public Sub New(document As PresentationDocument, slide As Zalrovan.Mos.Core.PowerPoint2013Wrapper.Presentation.Slide, source As C.PlotArea)
            MyBase.New(document, source)
            _slide = slide
        End Sub

        ''' <summary>
        ''' Cache for the line chart wrapper, filled by the first LineChart read that finds a source
        ''' element.
        ''' </summary>
        Private _lineChart As LineChart
        Public ReadOnly Property LineChart As LineChart
            Get
                ' Only the first LineChart child counts, so a plot area holding two line charts
                ' exposes just the first. The bar, pie and 3-D pie properties below follow the
                ' same pattern, each with its own cache field.
                Dim sourceChild = Source.Elements(Of C.LineChart)().FirstOrDefault()
                If sourceChild Is Nothing Then
                    Return Nothing
                Else
                    If _lineChart Is Nothing Then
                        _lineChart = New LineChart(Me.Document, _slide, sourceChild)
                    End If
                    Return _lineChart
                End If
            End Get
        End Property

        Private _barChart As BarChart
        Public ReadOnly Property BarChart As BarChart
            Get
                Dim sourceChild = Source.Elements(Of C.BarChart)().FirstOrDefault()
                If sourceChild Is Nothing Then
                    Return Nothing
                Else
                    If _barChart Is Nothing Then
                        _barChart = New BarChart(Me.Document, _slide, sourceChild)
                    End If
                    Return _barChart
                End If
            End Get
        End Property

        Private _pieChart As PieChart
        Public ReadOnly Property PieChart As PieChart
            Get
                Dim sourceChild = Source.Elements(Of C.PieChart)().FirstOrDefault()
                If sourceChild Is Nothing Then
                    Return Nothing
                Else
                    If _pieChart Is Nothing Then
                        _pieChart = New PieChart(Me.Document, _slide, sourceChild)
                    End If
                    Return _pieChart
                End If
            End Get
        End Property

        Private _pie3DChart As Pie3DChart
        Public ReadOnly Property Pie3DChart As Pie3DChart
            Get
                Dim sourceChild = Source.Elements(Of C.Pie3DChart)().FirstOrDefault()
                If sourceChild Is Nothing Then
                    Return Nothing
                Else
                    If _pie3DChart Is Nothing Then
                        _pie3DChart = New Pie3DChart(Me.Document, _slide, sourceChild)
                    End If
                    Return _pie3DChart
                End If
            End Get
        End Property

    End Class
End Namespace
