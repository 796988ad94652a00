
' Wraps one cached numeric point of a chart series, exposing its index and an eagerly built
' wrapper of its value text.
Namespace PowerPoint2013Wrapper.Charts
	Public Class NumericPoint
		Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.Charts.NumericPoint)

		Private ReadOnly _slide As Presentation.Slide
		Private ReadOnly _numericValue As NumericValue

        Public Sub New(document As PresentationDocument, slide As Presentation.Slide, src As DocumentFormat.OpenXml.Drawing.Charts.NumericPoint)
            MyBase.New (document, src)
            _slide = slide
            If src.NumericValue IsNot Nothing Then
                _numericValue = New NumericValue(document,slide,src.NumericValue)
            End If
        End Sub

        Public ReadOnly Property Index As UInteger
            Get
                ' Nothing converts to 0 for UInteger, so a point with no index reads as index 0,
                ' the same as the first point.
                If Source.Index Is Nothing OrElse Not Source.Index.HasValue Then Return Nothing
                Return Source.Index.Value
            End Get
        End Property

        Public ReadOnly Property NumericValue As NumericValue
            Get
                Return _numericValue
            End Get
        End Property
    End Class
End Namespace
