Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Presentation

Namespace PowerPoint2013Wrapper.Presentation
	Public Class BackgroundProperties
		Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.BackgroundProperties)

		Private ReadOnly _gradientFill As Drawing.GradientFill

		Public Sub New(ByVal document As PresentationDocument, ByVal source As DocumentFormat.OpenXml.Presentation.BackgroundProperties)
			MyBase.New(document, source)

			' Only a gradient fill is wrapped, and only the first one. Any other fill leaves
			' GradientFill as Nothing.
			Dim gradientFillCount As Integer = source.Elements(Of DocumentFormat.OpenXml.Drawing.GradientFill)().Count()
			' The count guards FirstOrDefault, which returns Nothing on an empty sequence, so the
			' wrapper is only built around a real element.
			If 0 < gradientFillCount Then
				' Elements enumerates direct children only, so a gradient fill nested deeper is
				' not found.
				_gradientFill = New Drawing.GradientFill(document, source.Elements(Of DocumentFormat.OpenXml.Drawing.GradientFill)().FirstOrDefault())
			End If
		End Sub


		''' <summary>
		''' Fixed at construction; later edits to the source never change it.
		''' </summary>
		Public ReadOnly Property GradientFill As Drawing.GradientFill
			Get
				Return _gradientFill
			End Get
		End Property


	End Class

End Namespace
