
' Wraps a chart formula element and returns its inner text as is; the slide is kept with the
' wrapper.
Namespace PowerPoint2013Wrapper.Charts
	Public Class Formula
		Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.Charts.Formula)

		Private ReadOnly _slide As Presentation.Slide

		Public Sub New(document As PresentationDocument, slide As Presentation.Slide, src As DocumentFormat.OpenXml.Drawing.Charts.Formula)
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
