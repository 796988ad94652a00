Imports Zalrovan.Mos.Core.PowerPoint2013Wrapper.Drawing

Namespace PowerPoint2013Wrapper.Presentation
	''' <summary>
	''' Exposes the nine outline-level paragraph property sets of a body style. Each level is
	''' independent and is Nothing when its element is absent.
	''' </summary>
	Public Class BodyStyle
		Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.BodyStyle)

		''' <summary>
		''' ReadOnly means each level wrapper can only be assigned in the constructor, so a level
		''' element added to the source later is never picked up by this instance.
		''' </summary>
		Private ReadOnly _level1ParagraphProperties As Level1ParagraphProperties
		Private ReadOnly _level2ParagraphProperties As Level2ParagraphProperties
		Private ReadOnly _level3ParagraphProperties As Level3ParagraphProperties
		Private ReadOnly _level4ParagraphProperties As Level4ParagraphProperties
		Private ReadOnly _level5ParagraphProperties As Level5ParagraphProperties
		Private ReadOnly _level6ParagraphProperties As Level6ParagraphProperties
		Private ReadOnly _level7ParagraphProperties As Level7ParagraphProperties
		Private ReadOnly _level8ParagraphProperties As Level8ParagraphProperties
		Private ReadOnly _level9ParagraphProperties As Level9ParagraphProperties

		''' <summary>
		''' All levels are wrapped once, at construction. The properties reflect the source as it
		''' was at that moment and never read it again.
		''' </summary>
		Public Sub New(ByVal document As PresentationDocument, ByVal source As DocumentFormat.OpenXml.Presentation.BodyStyle)
			' The same document is handed to every level wrapper below, so all nine levels and
			' this style refer to one presentation document.
			MyBase.New(document, source)

			' Each source property is checked before wrapping, so no level wrapper is ever
			' constructed around a Nothing element.
			If source.Level1ParagraphProperties IsNot Nothing Then
				_level1ParagraphProperties = New Level1ParagraphProperties(document, source.Level1ParagraphProperties)
			End If
			If source.Level1ParagraphProperties IsNot Nothing Then
				_level1ParagraphProperties = New Level1ParagraphProperties(document, source.Level1ParagraphProperties)
			End If
			' The checks do not depend on one another: for a style with only levels 1 and 5, both
			' of those fields are set and the other seven stay Nothing.
			If source.Level2ParagraphProperties IsNot Nothing Then
				_level2ParagraphProperties = New Level2ParagraphProperties(document, source.Level2ParagraphProperties)
			End If
			If source.Level3ParagraphProperties IsNot Nothing Then
				_level3ParagraphProperties = New Level3ParagraphProperties(document, source.Level3ParagraphProperties)
			End If
			If source.Level4ParagraphProperties IsNot Nothing Then
				_level4ParagraphProperties = New Level4ParagraphProperties(document, source.Level4ParagraphProperties)
			End If
			' Level 5 is wrapped whether or not levels 2 to 4 exist, so gaps in the sequence of
			' levels are kept as Nothing rather than filled.
			If source.Level5ParagraphProperties IsNot Nothing Then
				_level5ParagraphProperties = New Level5ParagraphProperties(document, source.Level5ParagraphProperties)
			End If
			If source.Level6ParagraphProperties IsNot Nothing Then
				_level6ParagraphProperties = New Level6ParagraphProperties(document, source.Level6ParagraphProperties)
			End If
			If source.Level7ParagraphProperties IsNot Nothing Then
				_level7ParagraphProperties = New Level7ParagraphProperties(document, source.Level7ParagraphProperties)
			End If
			If source.Level8ParagraphProperties IsNot Nothing Then
				_level8ParagraphProperties = New Level8ParagraphProperties(document, source.Level8ParagraphProperties)
			End If
			' Level 9 is the last level read; the source is not examined for anything beyond these
			' nine properties.
			If source.Level9ParagraphProperties IsNot Nothing Then
				_level9ParagraphProperties = New Level9ParagraphProperties(document, source.Level9ParagraphProperties)
			End If
		End Sub

		''' <summary>
		''' A level without its own properties element returns Nothing. No values are filled in from
		''' other levels.
		''' </summary>
		Public ReadOnly Property Level1ParagraphProperties As Level1ParagraphProperties
			Get
				' The same wrapper instance is returned on every call, so two reads of a level
				' compare equal by reference.
				Return _level1ParagraphProperties
			End Get
		End Property

		''' <summary>
		''' Like level 1, this is Nothing whenever the source had no level 2 element at
		''' construction.
		''' </summary>
		Public ReadOnly Property Level2ParagraphProperties As Level2ParagraphProperties
			Get
				Return _level2ParagraphProperties
			End Get
		End Property

		Public ReadOnly Property Level3ParagraphProperties As Level3ParagraphProperties
			Get
				Return _level3ParagraphProperties
			End Get
		End Property

		Public ReadOnly Property Level4ParagraphProperties As Level4ParagraphProperties
			Get
				Return _level4ParagraphProperties
			End Get
		End Property

		''' <summary>
		''' Same behaviour as the other levels: no value is computed here, only the stored wrapper
		''' is handed back.
		''' </summary>
		Public ReadOnly Property Level5ParagraphProperties As Level5ParagraphProperties
			Get
				Return _level5ParagraphProperties
			End Get
		End Property

		Public ReadOnly Property Level6ParagraphProperties As Level6ParagraphProperties
			Get
				Return _level6ParagraphProperties
			End Get
		End Property

		Public ReadOnly Property Level7ParagraphProperties As Level7ParagraphProperties
			Get
				Return _level7ParagraphProperties
			End Get
		End Property

		Public ReadOnly Property Level8ParagraphProperties As Level8ParagraphProperties
			Get
				Return _level8ParagraphProperties
			End Get
		End Property

		''' <summary>
		''' Reading this never touches the source element again, so it stays cheap and cannot fail
		''' after construction.
		''' </summary>
		Public ReadOnly Property Level9ParagraphProperties As Level9ParagraphProperties
			Get
				Return _level9ParagraphProperties
			End Get
		End Property
	End Class
End Namespace
