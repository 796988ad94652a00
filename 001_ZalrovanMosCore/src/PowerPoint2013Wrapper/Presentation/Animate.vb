' Wraps an animate behavior. Its common behavior is wrapped lazily, and its calculation mode and
' value type are passed through from the source on each read.
Imports DocumentFormat.OpenXml.Presentation

Namespace PowerPoint2013Wrapper.Presentation
	Public Class Animate
		Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.Animate)

		Private _commonBehavior As CommonBehavior

		Public Sub New(ByVal document As PresentationDocument, ByVal source As DocumentFormat.OpenXml.Presentation.Animate)
			MyBase.New(document, source)
		End Sub

		Public ReadOnly Property CommonBehavior As CommonBehavior
			Get
				If Source.CommonBehavior Is Nothing Then
					Return Nothing
				End If

				' The wrapper is built on first access and cached, so later reads return that same
				' instance even if the source child is replaced.
				If _commonBehavior Is Nothing Then
					_commonBehavior = New CommonBehavior(Me.Document, Source.CommonBehavior)
				End If

				Return _commonBehavior
			End Get
		End Property

		Public ReadOnly Property CalculationMode As DocumentFormat.OpenXml.Presentation.AnimateBehaviorCalculateModeValues
			Get
				' A missing attribute returns Nothing, which becomes the return type's default
				' value; otherwise the source value is converted implicitly to the return type.
				If Source.CalculationMode Is Nothing Then
					Return Nothing
				End If

				Return Source.CalculationMode
			End Get
		End Property

		Public ReadOnly Property ValueType As DocumentFormat.OpenXml.Presentation.AnimateBehaviorValues
			Get
				If Source.ValueType Is Nothing Then
					Return Nothing
				End If

				Return Source.ValueType
			End Get
		End Property
	End Class
End Namespace
