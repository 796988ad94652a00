' Wraps the root of a diagram data model and builds its point list and connection list wrappers
' once in the constructor. Each list is optional. When a list is absent, its property stays
' Nothing rather than an empty list, so callers must tell a missing list apart from an empty one.
Imports DocumentFormat.OpenXml.Packaging
Imports D = DocumentFormat.OpenXml.Drawing.Diagrams

Namespace PowerPoint2013Wrapper.Diagram
    Public Class DataModelRoot
        Inherits Wrapper(Of D.DataModelRoot)

        Private ReadOnly _pointList As PointList
        Private ReadOnly _connectionList As ConnectionList

        Public Sub New(document As PresentationDocument, source As D.DataModelRoot)
            MyBase.New(document, source)
            If source.PointList IsNot Nothing Then
                Me._pointList = New PointList(document, source.PointList)
            End If
            If source.ConnectionList IsNot Nothing Then
                Me._connectionList = New ConnectionList(document, source.ConnectionList)
            End If
        End Sub

        Public ReadOnly Property PointList As PointList
            Get
                Return _pointList
            End Get
        End Property

        Public ReadOnly Property ConnectionList As ConnectionList
            Get
                Return _connectionList
            End Get
        End Property


    End Class
End Namespace
