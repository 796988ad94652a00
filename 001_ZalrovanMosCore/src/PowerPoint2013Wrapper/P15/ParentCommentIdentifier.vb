' Exposes the author id and index of a PowerPoint 2013 parent comment reference, read from the
' source on every access.
Namespace PowerPoint2013Wrapper.P15
	Public Class ParentCommentIdentifier
		Inherits Wrapper(Of DocumentFormat.OpenXml.Office2013.PowerPoint.ParentCommentIdentifier)

		Public Sub New(ByVal document As PresentationDocument,
				ByVal source As DocumentFormat.OpenXml.Office2013.PowerPoint.ParentCommentIdentifier)
			MyBase.New(document, source)

		End Sub

		Public ReadOnly Property AuthorId As UInteger
			Get
				' Returning Nothing from a UInteger property yields 0, so a missing attribute
				' cannot be told apart from an explicit zero.
				If Source.AuthorId Is Nothing Then
					Return Nothing
				End If

				Return Source.AuthorId.Value

			End Get
		End Property

		Public ReadOnly Property Index As UInteger
			Get
				If Source.Index Is Nothing Then
					Return Nothing
				End If

				Return Source.Index.Value

			End Get
		End Property

	End Class
End Namespace
