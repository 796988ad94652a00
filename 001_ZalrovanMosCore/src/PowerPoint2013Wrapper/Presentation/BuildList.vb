' Wraps a slide's build list and exposes only its first graphic build entry, built on first
' access.
Imports DocumentFormat.OpenXml.Presentation

Namespace PowerPoint2013Wrapper.Presentation

	Public Class BuildList
		Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.BuildList)

		Private _buildGraphics As BuildGraphics
		Public Sub New(ByVal document As PresentationDocument, ByVal source As DocumentFormat.OpenXml.Presentation.BuildList)
			MyBase.New(document, source)
		End Sub

		Public ReadOnly Property BuildGraphics As BuildGraphics
			Get
				If _buildGraphics IsNot Nothing Then Return _buildGraphics
				' GetFirstChild is called twice, once to test and once to wrap. Any later graphic
				' build entries in the list are never reachable through this property.
				If _buildGraphics Is Nothing AndAlso Source.GetFirstChild(Of DocumentFormat.OpenXml.Presentation.BuildGraphics)() IsNot Nothing Then _buildGraphics = New BuildGraphics(Me.Document, Source.GetFirstChild(Of DocumentFormat.OpenXml.Presentation.BuildGraphics)())
				Return _buildGraphics
			End Get
		End Property

	End Class


End Namespace
