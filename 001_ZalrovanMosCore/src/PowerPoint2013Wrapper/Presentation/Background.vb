' Wraps a slide background and wraps its background properties once, at construction.
Imports DocumentFormat.OpenXml.Presentation

Namespace PowerPoint2013Wrapper.Presentation
	Public Class Background
		Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.Background)

		Private ReadOnly _backgroundProperties As BackgroundProperties

		Public Sub New(ByVal document As PresentationDocument, ByVal source As DocumentFormat.OpenXml.Presentation.Background)
			MyBase.New(document, source)

			' When the source has no background properties element, BackgroundProperties stays
			' Nothing for the life of the wrapper.
			If source.BackgroundProperties IsNot Nothing Then
				_backgroundProperties = New BackgroundProperties(document, source.BackgroundProperties)
			End If

		End Sub

		Public ReadOnly Property BackgroundProperties As BackgroundProperties
			Get
				Return _backgroundProperties
			End Get
		End Property



	End Class
End Namespace
