' Wraps one connection of a diagram data model, copying each of its attributes into a read-only
' field in the constructor and returning those copies from the properties. The source and
' destination ids can be matched against the ModelId of the points in the same data model. Because
' the values are copied once, XML edits made after construction are not seen.
Imports DocumentFormat.OpenXml.Packaging
Imports D = DocumentFormat.OpenXml.Drawing.Diagrams

Namespace PowerPoint2013Wrapper.Diagram
    Public Class Connection
        Inherits Wrapper(Of D.Connection)

        ''' <summary>
        ''' Absent ids leave Nothing here, so a connection missing an end id gives no way to resolve
        ''' that endpoint.
        ''' </summary>
        Private ReadOnly _destinationId As String
        ''' <summary>
        ''' Absent positions leave 0, which can't be told apart from an explicit position of 0.
        ''' </summary>
        Private ReadOnly _destinationPosition As UInt32
        Private ReadOnly _localName As String
        Private ReadOnly _modelId As String
        Private ReadOnly _parentTransitionId As String
        Private ReadOnly _siblingTransitionId As String
        Private ReadOnly _sourceId As String
        Private ReadOnly _sourcePosition As UInt32
        ''' <summary>
        ''' This value is used when the Type attribute is absent, so a missing type is reported as
        ''' ParentOf, the schema's default.
        ''' </summary>
        Private ReadOnly _type As D.ConnectionValues = D.ConnectionValues.ParentOf

        Public Sub New(document As PresentationDocument, source As D.Connection)

            MyBase.New(document, source)
            If source.DestinationId IsNot Nothing Then
                _destinationId = source.DestinationId.Value
            End If
            If source.DestinationPosition IsNot Nothing Then
                _destinationPosition = source.DestinationPosition.Value
            End If
            ' LocalName is the element's own XML name from the SDK, not an attribute, so it is
            ' always set and needs no null check.
            _localName = source.LocalName
            ' Each optional string attribute is copied only when present; otherwise its field
            ' stays Nothing, which callers must handle.
            If source.ModelId IsNot Nothing Then _modelId = source.ModelId.Value
            If source.ParentTransitionId IsNot Nothing Then _parentTransitionId = source.ParentTransitionId.Value
            If source.SiblingTransitionId IsNot Nothing Then _siblingTransitionId = source.SiblingTransitionId.Value
            If source.SourceId IsNot Nothing Then _sourceId = source.SourceId.Value
            If source.SourcePosition IsNot Nothing Then _sourcePosition = source.SourcePosition.Value
            If source.Type IsNot Nothing Then
                _type = source.Type.Value
            End If

        End Sub

        Public ReadOnly Property DestinationId As String
            Get
                Return _destinationId
            End Get
        End Property

        Public ReadOnly Property DestinationPosition As UInt32
            Get
                Return _destinationPosition
            End Get
        End Property

        Public ReadOnly Property LocalName As String
            Get
                Return _localName
            End Get
        End Property

        Public ReadOnly Property ModelId As String
            Get
                Return _modelId
            End Get
        End Property

        Public ReadOnly Property ParentTransitionId As String
            Get
                Return _parentTransitionId
            End Get
        End Property

        Public ReadOnly Property SiblingTransitionId As String
            Get
                Return _siblingTransitionId
            End Get
        End Property

        Public ReadOnly Property SourceId As String
            Get
                Return _sourceId
            End Get
        End Property

        Public ReadOnly Property SourcePosition As UInt32
            Get
                Return _sourcePosition
            End Get
        End Property

        Public ReadOnly Property Type As D.ConnectionValues
            Get
                Return _type
            End Get
        End Property

    End Class
End Namespace
