' Turns a shape's application non-visual drawing properties into a small read-only tree. The
' properties wrap their first extension list, the list wraps every extension in document order,
' and each extension captures its URI and its first PowerPoint 2010 media element. All of this
' work happens in the constructors, so building the outer wrapper also walks down to the media and
' resolves its data part.
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Presentation

Namespace PowerPoint2013Wrapper.Presentation
	Public Class ApplicationNonVisualDrawingProperties
		Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.ApplicationNonVisualDrawingProperties)

		Private ReadOnly _extensionList As ApplicationNonVisualDrawingPropertiesExtensionList

		Public Sub New(ByVal document As PresentationDocument, ByVal source As DocumentFormat.OpenXml.Presentation.ApplicationNonVisualDrawingProperties)
			MyBase.New(document, source)

			' Only the first extension list child is wrapped; when there is none, ExtensionList
			' stays Nothing.
			Dim extensionListCount As Integer = source.Elements(Of DocumentFormat.OpenXml.Presentation.ApplicationNonVisualDrawingPropertiesExtensionList)().Count
            If 0 < extensionListCount Then
                Dim extensionList As DocumentFormat.OpenXml.Presentation.ApplicationNonVisualDrawingPropertiesExtensionList = source.Elements(Of DocumentFormat.OpenXml.Presentation.ApplicationNonVisualDrawingPropertiesExtensionList)().FirstOrDefault
                _extensionList = New ApplicationNonVisualDrawingPropertiesExtensionList(document, extensionList)
            End If
        End Sub

		Public ReadOnly Property ExtensionList As ApplicationNonVisualDrawingPropertiesExtensionList
			Get
				Return _extensionList
			End Get
		End Property

	End Class

	Public Class ApplicationNonVisualDrawingPropertiesExtension
		Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.ApplicationNonVisualDrawingPropertiesExtension)

		Private _uri As String

		''' <summary>
		''' Assigned only in the constructor, and left Nothing when the extension holds no media
		''' element.
		''' </summary>
		Private _media As P14.Media

		Public Sub New(ByVal document As PresentationDocument, ByVal source As DocumentFormat.OpenXml.Presentation.ApplicationNonVisualDrawingPropertiesExtension)
			MyBase.New(document, source)

			' The URI is copied as given and stays Nothing when the attribute is absent.
			If source.Uri IsNot Nothing Then
				_uri = source.Uri.Value
			End If

            ' Only the first media child becomes a P14.Media. Extensions carrying other content
            ' leave Media as Nothing, though they still appear in the list.
            Dim mediaCount As Integer = source.Elements(Of DocumentFormat.OpenXml.Office2010.PowerPoint.Media)().Count()
            If 0 < mediaCount Then
                Dim media As DocumentFormat.OpenXml.Office2010.PowerPoint.Media = source.Elements(Of DocumentFormat.OpenXml.Office2010.PowerPoint.Media)().FirstOrDefault
                If media IsNot Nothing Then
                    _media = New P14.Media(document, media)
                End If
            End If
        End Sub

		Public ReadOnly Property Uri As String
			Get
				Return _uri
			End Get
		End Property

		Public ReadOnly Property Media As P14.Media
			Get
				Return _media
			End Get
		End Property

	End Class


	''' <summary>
	''' Each extension element becomes one item, in the order the elements appear; an empty source
	''' list yields zero items.
	''' </summary>
	Public Class ApplicationNonVisualDrawingPropertiesExtensionList
		Inherits ListWrapper(Of DocumentFormat.OpenXml.Presentation.ApplicationNonVisualDrawingPropertiesExtensionList, ApplicationNonVisualDrawingPropertiesExtension)

		Public Sub New(ByVal document As PresentationDocument, ByVal source As DocumentFormat.OpenXml.Presentation.ApplicationNonVisualDrawingPropertiesExtensionList)
			MyBase.New(document, source)

			Dim extensionCount As Integer = source.Elements(Of DocumentFormat.OpenXml.Presentation.ApplicationNonVisualDrawingPropertiesExtension)().Count()
			If 0 < extensionCount Then
				Dim extension As DocumentFormat.OpenXml.Presentation.ApplicationNonVisualDrawingPropertiesExtension
				For Each extension In source.Elements(Of DocumentFormat.OpenXml.Presentation.ApplicationNonVisualDrawingPropertiesExtension)()
					Add(New ApplicationNonVisualDrawingPropertiesExtension(document, extension))
				Next extension
			End If
		End Sub

	End Class
End Namespace
