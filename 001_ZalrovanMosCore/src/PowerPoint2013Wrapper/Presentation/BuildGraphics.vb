' Wraps a graphic build entry and exposes its build sub-element, built on first access.
Imports DocumentFormat.OpenXml.Presentation

Namespace PowerPoint2013Wrapper.Presentation
	Public Class BuildGraphics
		Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.BuildGraphics)

		Private _buildSubElement As BuildSubElement
		Public Sub New(ByVal document As PresentationDocument, ByVal source As DocumentFormat.OpenXml.Presentation.BuildGraphics)
			MyBase.New(document, source)
		End Sub

		Public ReadOnly Property BuildSubElement As BuildSubElement
			Get
				' The cache is checked first, so once a wrapper exists the source is not consulted
				' again. When the source has no sub-element, nothing is cached and each read
				' checks the source again.
				If _buildSubElement IsNot Nothing Then Return _buildSubElement
				If _buildSubElement Is Nothing AndAlso Source.BuildSubElement IsNot Nothing Then _buildSubElement = New BuildSubElement(Me.Document, Source.BuildSubElement)
				Return _buildSubElement
			End Get

		End Property

	End Class

End Namespace
