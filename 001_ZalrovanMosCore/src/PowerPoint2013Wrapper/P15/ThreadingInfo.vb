' Wraps a PowerPoint 2013 comment threading element and wraps its parent comment reference on
' first access.
Namespace PowerPoint2013Wrapper.P15
	Public Class ThreadingInfo
		Inherits Wrapper(Of DocumentFormat.OpenXml.Office2013.PowerPoint.ThreadingInfo)

		Public Sub New(ByVal document As PresentationDocument,
				ByVal source As DocumentFormat.OpenXml.Office2013.PowerPoint.ThreadingInfo)
			MyBase.New(document, source)

		End Sub

		Private _parentCommentIdentifier As ParentCommentIdentifier

		Public ReadOnly Property ParentCommentIdentifier() As ParentCommentIdentifier
			Get
				' The source is checked before the cache on every call. A reference removed from
				' the source therefore returns Nothing even after a wrapper was cached, while
				' otherwise the first wrapper built is reused.
				If Source.ParentCommentIdentifier Is Nothing Then
					Return Nothing
				End If

				If _parentCommentIdentifier Is Nothing Then
					_parentCommentIdentifier = New ParentCommentIdentifier(Me.Document, Source.ParentCommentIdentifier)
				End If

				Return _parentCommentIdentifier

			End Get
		End Property

	End Class
End Namespace
