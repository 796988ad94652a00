' Exposes the inversion flag of a PowerPoint 2010 prism transition, read from the source on every
' access.
Namespace PowerPoint2013Wrapper.P14
	Public Class PrismTransition
		Inherits Wrapper(Of DocumentFormat.OpenXml.Office2010.PowerPoint.PrismTransition)

		Public Sub New(ByVal document As PresentationDocument, ByVal source As DocumentFormat.OpenXml.Office2010.PowerPoint.PrismTransition)
			MyBase.New(document, source)

		End Sub

		''' <summary>
		''' An absent attribute reads as False, never Nothing.
		''' </summary>
		Public ReadOnly Property IsInverted() As Boolean
			Get
				If Source.IsInverted Is Nothing Then
					Return False
				End If

				Return Source.IsInverted.Value

			End Get
		End Property

	End Class
End Namespace
