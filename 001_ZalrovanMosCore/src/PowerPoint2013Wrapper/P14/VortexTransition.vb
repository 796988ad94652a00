' Wraps a PowerPoint 2010 vortex transition and copies its slide direction once, at construction.
Namespace PowerPoint2013Wrapper.P14
	Public Class VortexTransition
		Inherits Wrapper(Of DocumentFormat.OpenXml.Office2010.PowerPoint.VortexTransition)

		Private ReadOnly _direction As DocumentFormat.OpenXml.Presentation.TransitionSlideDirectionValues

		Public Sub New(ByVal document As PresentationDocument, ByVal source As DocumentFormat.OpenXml.Office2010.PowerPoint.VortexTransition)
			MyBase.New(document, source)

			' When the attribute is absent, the field keeps the enum's default value, so Direction
			' cannot tell a missing direction from that default member.
			If source.Direction IsNot Nothing Then
				_direction = source.Direction.Value
			End If

		End Sub

		Public ReadOnly Property Direction As DocumentFormat.OpenXml.Presentation.TransitionSlideDirectionValues
			Get
				Return _direction
			End Get
		End Property

	End Class
End Namespace
