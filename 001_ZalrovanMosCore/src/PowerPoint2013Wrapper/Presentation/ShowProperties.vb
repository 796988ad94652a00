' Wraps a presentation's show properties element, giving lazy access to its pen color and
' extension list. Each property returns Nothing while no direct child of that type exists.
' Otherwise it wraps the first such child and caches the wrapper.
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Presentation
Imports Zalrovan.Mos.Core.PowerPoint2013Wrapper

Namespace PowerPoint2013Wrapper.Presentation
    Public Class ShowProperties
        Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.ShowProperties)
        Private _penColor As PenColor
        Private _showPropertiesExtensionList As ShowPropertiesExtensionList

        ''' <summary>
        ''' Presence is checked on every read before the cache is consulted; once built, the wrapper
        ''' stays tied to the element it first wrapped.
        ''' </summary>
        Public ReadOnly Property PenColor As PenColor
            Get
                If Source.Elements(Of DocumentFormat.OpenXml.Presentation.PenColor)().Count = 0 Then
                    Return Nothing
                End If
                
                If _penColor Is Nothing Then _penColor = New PenColor(Document, Source.Elements(Of DocumentFormat.OpenXml.Presentation.PenColor)().FirstOrDefault)
                Return _penColor
            End Get
        End Property

        ''' <summary>
        ''' Follows the same pattern as PenColor: the extension list is wrapped on the first read
        ''' that finds it.
        ''' </summary>
        Public ReadOnly Property ShowPropertiesExtensionList As ShowPropertiesExtensionList
            Get
                If Source.Elements(Of DocumentFormat.OpenXml.Presentation.ShowPropertiesExtensionList)().Count = 0 Then Return Nothing

                If _showPropertiesExtensionList Is Nothing Then
                    _showPropertiesExtensionList = New ShowPropertiesExtensionList(Document, Source.Elements(Of DocumentFormat.OpenXml.Presentation.ShowPropertiesExtensionList)().FirstOrDefault)
                End If
                Return _showPropertiesExtensionList
            End Get
        End Property

        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Presentation.ShowProperties)
            MyBase.New(document, source)
        End Sub
    End Class
End Namespace
