' Wraps a picture's blip fill using two strategies. The blip is wrapped eagerly in the
' constructor, while the source rectangle is wrapped on first access and then cached.
Namespace PowerPoint2013Wrapper.Presentation
	Public Class BlipFill
		Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.BlipFill)

		Private ReadOnly _blip As Drawing.Blip
		Private _sourceRectangle As Drawing.SourceRectangle

		Public Sub New(ByVal document As PresentationDocument, ByVal source As DocumentFormat.OpenXml.Presentation.BlipFill)
			MyBase.New(document, source)

			If source.Blip IsNot Nothing Then
				_blip = New Drawing.Blip(document, source.Blip)
			End If

		End Sub

		Public ReadOnly Property Blip As Drawing.Blip
			Get
				Return _blip
			End Get
		End Property

		Public ReadOnly Property SourceRectangle As Drawing.SourceRectangle
			Get
				' Source presence is checked before the cache, so removing the rectangle from the
				' source makes this return Nothing even after a wrapper was cached.
				If Source.SourceRectangle Is Nothing Then
					Return Nothing
				End If

				If _sourceRectangle Is Nothing Then
					_sourceRectangle = New Drawing.SourceRectangle(Me.Document, Source.SourceRectangle)
				End If

				Return _sourceRectangle

			End Get
		End Property

	End Class
End Namespace
