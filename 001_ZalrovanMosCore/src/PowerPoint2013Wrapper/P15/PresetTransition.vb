' Exposes the preset string of a PowerPoint 2013 preset transition, read live from the source.
Namespace PowerPoint2013Wrapper.P15
	Public Class PresetTransition
		Inherits Wrapper(Of DocumentFormat.OpenXml.Office2013.PowerPoint.PresetTransition)

		Public Sub New(ByVal document As PresentationDocument,
				ByVal source As DocumentFormat.OpenXml.Office2013.PowerPoint.PresetTransition)
			MyBase.New(document, source)

		End Sub

		Public ReadOnly Property Preset As String
			Get
				' A missing attribute returns Nothing, not an empty string.
				If Source.Preset Is Nothing Then
					Return Nothing
				End If

				Return Source.Preset.Value

			End Get
		End Property

	End Class
End Namespace
