' Wraps a diagram's presentation layout variables and, at construction, builds a Direction wrapper
' for the direction child if one exists.
Imports DocumentFormat.OpenXml.Packaging
Imports D = DocumentFormat.OpenXml.Drawing.Diagrams

Namespace PowerPoint2013Wrapper.Diagram
    Public Class PresentationLayoutVariables
        Inherits Wrapper(Of D.PresentationLayoutVariables)

        Private ReadOnly _direction As Direction

        Public Sub New(document As PresentationDocument, source As D.PresentationLayoutVariables)

            MyBase.New(document, source)
            ' Without a direction child the property stays Nothing, not a Direction holding
            ' Normal.
            If source.Direction IsNot Nothing Then
                _direction = New Direction(document, source.Direction)
            End If

        End Sub

        Public ReadOnly Property Direction As Direction
            Get
                Return _direction
            End Get
        End Property

    End Class
End Namespace
