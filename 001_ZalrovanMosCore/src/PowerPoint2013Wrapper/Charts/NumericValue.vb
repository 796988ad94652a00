
' Wraps a chart numeric value element and returns its text as stored, leaving any parsing to the
' caller; the slide is kept alongside the document.
Namespace PowerPoint2013Wrapper.Charts
	Public Class NumericValue
		Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.Charts.NumericValue)
		Private ReadOnly _slide As Presentation.Slide

        Public Sub New(document As PresentationDocument, slide As Presentation.Slide, src As DocumentFormat.OpenXml.Drawing.Charts.NumericValue)
            MyBase.New(document, src)
            _slide = slide
        End Sub

        Public ReadOnly Property Text As String
            Get
                Return Source.Text
            End Get
        End Property
    End Class
End Namespace
