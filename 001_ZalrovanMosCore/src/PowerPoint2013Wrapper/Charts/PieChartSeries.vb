' Wraps one pie chart series element, building wrappers for its series name, category data and
' values once in the constructor and exposing them through read-only properties. Each child
' wrapper gets the same document and slide, so the slide reference passes down to StringReference,
' NumberReference and the wrappers below them. The fields are filled only at construction, so
' later edits to the underlying XML are not reflected.
Imports DocumentFormat.OpenXml.Packaging
Imports C = DocumentFormat.OpenXml.Drawing.Charts

Namespace PowerPoint2013Wrapper.Charts
    Public Class PieChartSeries
        Inherits Wrapper(Of C.PieChartSeries)

        Private ReadOnly _slide As Zalrovan.Mos.Core.PowerPoint2013Wrapper.Presentation.Slide
        Private ReadOnly _seriesText As SeriesText
        Private ReadOnly _categoryAxisData As CategoryAxisData
        Private ReadOnly _values As Values

        Public Sub New(document As PresentationDocument, slide As Zalrovan.Mos.Core.PowerPoint2013Wrapper.Presentation.Slide, source As C.PieChartSeries)
            MyBase.New(document, source)
            _slide = slide
            ' Only the first SeriesText child is wrapped; when none exists the property stays
            ' Nothing, so callers must check before use. The same rule holds for the category data
            ' and values below.
            If source.Elements(Of C.SeriesText)().FirstOrDefault() IsNot Nothing Then
                _seriesText = New SeriesText(document, slide, source.Elements(Of C.SeriesText)().FirstOrDefault())
            End If
            If source.Elements(Of C.CategoryAxisData)().FirstOrDefault() IsNot Nothing Then
                _categoryAxisData = New CategoryAxisData(document, slide, source.Elements(Of C.CategoryAxisData)().FirstOrDefault())
            End If
            If source.Elements(Of C.Values)().FirstOrDefault() IsNot Nothing Then
                _values = New Values(document, slide, source.Elements(Of C.Values)().FirstOrDefault())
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
