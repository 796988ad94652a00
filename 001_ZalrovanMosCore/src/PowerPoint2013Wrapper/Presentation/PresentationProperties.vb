' Wraps a presentation-properties element and gives lazy access to its show properties.
Namespace PowerPoint2013Wrapper.Presentation
    Public Class PresentationProperties
        Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.PresentationProperties)

        Private _showProperties As ShowProperties

        ''' <summary>
        ''' Returns Nothing while the showPr element is absent; once wrapped, the same
        ''' ShowProperties instance is returned on every later read.
        ''' </summary>
        Public ReadOnly Property ShowProperties As ShowProperties
            Get
                If Source.ShowProperties Is Nothing Then Return Nothing
                If _showProperties Is Nothing Then _showProperties = New ShowProperties(Document, Source.ShowProperties)
                Return _showProperties
            End Get
        End Property

        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Presentation.PresentationProperties)
            MyBase.New(document, source)
        End Sub
    End Class
End Namespace
