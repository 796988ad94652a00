' Wraps an a:videoFile element and copies its link attribute into a read-only field once, in the
' constructor.
Imports DocumentFormat.OpenXml.Drawing

Namespace PowerPoint2013Wrapper.Drawing
    Public Class VideoFromFile
        Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.VideoFromFile)

        Private ReadOnly _link As String

        Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Drawing.VideoFromFile)
            MyBase.New(document, source)
            ' If the attribute is absent, _link stays Nothing, and Link returns Nothing rather
            ' than an empty string.
            If source.Link IsNot Nothing Then
                _link = source.Link.Value
            End If
        End Sub

        ''' <summary>
        ''' 映像ファイルへのURI
        ''' </summary>
        Public ReadOnly Property Link As String
            Get
                Return _link
            End Get
        End Property

    End Class
End Namespace
