' Wraps an animate-motion element and builds its common behavior wrapper on first access.
Imports DocumentFormat.OpenXml.Presentation

Namespace PowerPoint2013Wrapper.Presentation
	Public Class AnimateMotion
		Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.AnimateMotion)

		Private _commonBehavior As CommonBehavior

		Public Sub New(ByVal document As PresentationDocument, ByVal source As DocumentFormat.OpenXml.Presentation.AnimateMotion)
			MyBase.New(document, source)
		End Sub

		Public ReadOnly Property CommonBehavior As CommonBehavior
			Get
				' When the source has no common behavior, this returns Nothing without caching
				' anything, so a child added later is picked up on the next read.
				If Source.CommonBehavior Is Nothing Then
					Return Nothing
				End If

				If _commonBehavior Is Nothing Then
					_commonBehavior = New CommonBehavior(Me.Document, Source.CommonBehavior)
				End If

				Return _commonBehavior
			End Get
		End Property

	End Class
End Namespace
