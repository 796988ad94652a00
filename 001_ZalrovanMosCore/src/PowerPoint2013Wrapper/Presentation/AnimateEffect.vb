' Wraps an animate-effect element and wraps its common behavior once, at construction, if one is
' present.
Imports DocumentFormat.OpenXml.Presentation

Namespace PowerPoint2013Wrapper.Presentation
	Public Class AnimateEffect
		Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.AnimateEffect)

		Private ReadOnly _commonBehavior As CommonBehavior

		Public Sub New(ByVal document As PresentationDocument, ByVal source As DocumentFormat.OpenXml.Presentation.AnimateEffect)
			MyBase.New(document, source)

			' Unlike its lazily built siblings, this wrapper is fixed here, so later changes to
			' the source child are not seen.
			If source.CommonBehavior IsNot Nothing Then
				_commonBehavior = New CommonBehavior(document, source.CommonBehavior)
			End If
		End Sub

		Public ReadOnly Property CommonBehavior As CommonBehavior
			Get
				Return _commonBehavior
			End Get
		End Property


	End Class
End Namespace
