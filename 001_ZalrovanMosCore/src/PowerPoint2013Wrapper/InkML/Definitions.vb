' Wraps an InkML definitions element and gives access to its brush child, which is wrapped on
' first read and then cached.
Imports DocumentFormat.OpenXml.InkML
Imports System.Linq

Namespace PowerPoint2013Wrapper.InkML
    Public Class Definitions
        Inherits Wrapper(Of DocumentFormat.OpenXml.InkML.Definitions)

        Private _brush As Brush

        Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.InkML.Definitions)
            MyBase.New(document, source)
        End Sub

        ''' <summary>
        ''' <brush>
        ''' </summary>
        Public ReadOnly Property Brush As Brush
            Get
                ' When several brush elements exist, only the first is wrapped; with none, Nothing
                ' is returned on every read, whatever is cached.
                If Source.Elements(Of DocumentFormat.OpenXml.InkML.Brush).Count = 0 Then
                    Return Nothing
                End If
                If _brush Is Nothing Then
                    _brush = New Brush(Document, Source.Elements(Of DocumentFormat.OpenXml.InkML.Brush).FirstOrDefault())
                End If
                Return _brush
            End Get
        End Property

    End Class
End Namespace
