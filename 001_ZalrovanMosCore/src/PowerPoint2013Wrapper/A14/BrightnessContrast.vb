
' Exposes the brightness and contrast attributes of an Office 2010 image-effect element as
' read-only integers.
Namespace PowerPoint2013Wrapper.A14
	Public Class BrightnessContrast
		Inherits Wrapper(Of DocumentFormat.OpenXml.Office2010.Drawing.BrightnessContrast)

		Public Sub New(document As PresentationDocument, src As DocumentFormat.OpenXml.Office2010.Drawing.BrightnessContrast)
			MyBase.New(document, src)
		End Sub

		''' <summary>
		''' Returns 0 when the attribute is missing, because Nothing becomes the Integer default;
		''' Contrast below follows the same rule.
		''' </summary>
		Public ReadOnly Property Bright As Integer
			Get
                If Source.Bright Is Nothing Then Return Nothing
                Return Source.Bright.Value
			End Get
		End Property

		Public ReadOnly Property Contrast As Integer
			Get
                If Source.Contrast Is Nothing Then Return Nothing
                Return Source.Contrast.Value
			End Get
		End Property
	End Class
End Namespace
