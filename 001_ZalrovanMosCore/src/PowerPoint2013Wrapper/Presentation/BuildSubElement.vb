' Wraps a build sub-element and exposes its diagram build settings, built on first access.
Imports DocumentFormat.OpenXml.Presentation

Namespace PowerPoint2013Wrapper.Presentation
	Public Class BuildSubElement
		Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.BuildSubElement)

		Private _buildDiagram As Drawing.BuildDiagram
		Public Sub New(ByVal document As PresentationDocument, ByVal source As DocumentFormat.OpenXml.Presentation.BuildSubElement)
			MyBase.New(document, source)
		End Sub

		Public ReadOnly Property BuildDiagram As Drawing.BuildDiagram
			Get
				' Returns the cached wrapper when there is one. Otherwise it wraps the source
				' diagram build if present, and leaves the cache empty when it is absent, so a
				' later read checks the source again.
				If _buildDiagram IsNot Nothing Then Return _buildDiagram
				If _buildDiagram Is Nothing AndAlso Source.BuildDiagram IsNot Nothing Then _buildDiagram = New Drawing.BuildDiagram(Me.Document, Source.BuildDiagram)
				Return _buildDiagram
			End Get
		End Property

	End Class
End Namespace
