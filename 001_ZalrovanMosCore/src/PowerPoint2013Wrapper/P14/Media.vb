' Wraps a PowerPoint 2010 media element and its optional trim range as read-only values that are
' captured once, in the constructors. Media matches its embed relationship id against the
' data-part references of the slide that contains the element, and wraps the matching media data
' part if there is one. It also wraps any trim child in MediaTrim. Nothing is read from the source
' again after construction.
Imports DocumentFormat.OpenXml.Packaging

Namespace PowerPoint2013Wrapper.P14
	Public Class Media
		Inherits Wrapper(Of DocumentFormat.OpenXml.Office2010.PowerPoint.Media)

		Private ReadOnly _embed As String
		Private ReadOnly _mediaDataPart As OpenXml.Packaging.MediaDataPart
		Private ReadOnly _mediaTrim As MediaTrim

		Public Sub New(ByVal document As PresentationDocument, ByVal source As DocumentFormat.OpenXml.Office2010.PowerPoint.Media)
			MyBase.New(document, source)

			If source.Embed IsNot Nothing Then
				_embed = source.Embed.Value

				' ---------------------------------------------------------------------------
				'  Related Part
				' ---------------------------------------------------------------------------
				Dim slide As DocumentFormat.OpenXml.Presentation.Slide = source.Ancestors(Of
							DocumentFormat.OpenXml.Presentation.Slide)().FirstOrDefault()
				' The slide is found by walking up the element's ancestors. A media element that
				' is not under a Slide, or a slide without a part, leaves MediaDataPart as
				' Nothing.
				If slide IsNot Nothing Then
					Dim slidePart As DocumentFormat.OpenXml.Packaging.SlidePart = slide.SlidePart
					If slidePart IsNot Nothing Then
						Dim dataPartReferenceRelationships As IEnumerable(Of DataPartReferenceRelationship) = slidePart.DataPartReferenceRelationships
						For Each relationship As DataPartReferenceRelationship In dataPartReferenceRelationships
							' This is a linear scan. The first reference whose id equals the embed
							' id ends the loop, even when its part is not a MediaDataPart, and in
							' that case the data part stays Nothing.
							If String.Equals(_embed, relationship.Id) Then
								If TypeOf relationship.DataPart Is DocumentFormat.OpenXml.Packaging.MediaDataPart Then
									_mediaDataPart = New OpenXml.Packaging.MediaDataPart(document, Nothing, DirectCast(relationship.DataPart, DocumentFormat.OpenXml.Packaging.MediaDataPart))
								End If
								Exit For
							End If
						Next
					End If
				End If

			End If

			' The trim is wrapped independently of Embed, so a media element with no embed id can
			' still expose a trim.
			If source.MediaTrim IsNot Nothing Then
				_mediaTrim = New MediaTrim(document, source.MediaTrim)
			End If

		End Sub

		Public ReadOnly Property Embed As String
			Get
				Return _embed
			End Get
		End Property

		Public ReadOnly Property MediaDataPart As OpenXml.Packaging.MediaDataPart
			Get
				Return _mediaDataPart
			End Get
		End Property


		Public ReadOnly Property MediaTrim As MediaTrim
			Get
				Return _mediaTrim
			End Get
		End Property

	End Class


	''' <summary>
	''' Start and End are kept as the raw attribute strings, and each stays Nothing when its
	''' attribute is absent.
	''' </summary>
	Public Class MediaTrim
		Inherits Wrapper(Of DocumentFormat.OpenXml.Office2010.PowerPoint.MediaTrim)

		Private ReadOnly _start As String
		Private ReadOnly _end As String

		Public Sub New(ByVal document As PresentationDocument, ByVal source As DocumentFormat.OpenXml.Office2010.PowerPoint.MediaTrim)
			MyBase.New(document, source)

			If source.Start IsNot Nothing Then
				_start = source.Start.Value
			End If

			If source.[End] IsNot Nothing Then
				_end = source.[End].Value
			End If
		End Sub

		Public ReadOnly Property Start As String
			Get
				Return _start
			End Get
		End Property

		Public ReadOnly Property [End] As String
			Get
				Return _end
			End Get
		End Property

	End Class
End Namespace
