' Wraps an InkML ink element and exposes its definitions child as a Definitions wrapper, created
' on first access and reused; it is the first link of the ink, definitions, brush chain.
Imports DocumentFormat.OpenXml.InkML
Imports System.Linq

Namespace PowerPoint2013Wrapper.InkML

    Public Class Ink
        Inherits Wrapper(Of DocumentFormat.OpenXml.InkML.Ink)

        Private _definitions As Definitions

        Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.InkML.Ink)
            MyBase.New(document, source)
        End Sub

        ''' <summary><definitions></summary>
        Public ReadOnly Property Definitions As Definitions
            Get
                ' Only the first definitions child is used; Count enumerates the children, and
                ' FirstOrDefault enumerates them again.
                If Source.Elements(Of DocumentFormat.OpenXml.InkML.Definitions).Count = 0 Then
                    Return Nothing
                End If
                If _definitions Is Nothing Then
                    _definitions = New Definitions(Document, Source.Elements(Of DocumentFormat.OpenXml.InkML.Definitions).FirstOrDefault())
                End If
                Return _definitions
            End Get
        End Property

    End Class

End Namespace
