
' Wraps a chart format-code element and exposes its text content unchanged; the slide is stored
' alongside the document.
Namespace PowerPoint2013Wrapper.Charts
	Public Class FormatCode
		Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.Charts.FormatCode)
		Private ReadOnly _slide As Presentation.Slide

		Public Sub New(document As PresentationDocument, slide As Presentation.Slide, src As DocumentFormat.OpenXml.Drawing.Charts.FormatCode)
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
