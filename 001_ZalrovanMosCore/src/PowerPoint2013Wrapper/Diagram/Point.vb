' Wraps one point of a diagram data model. Type, property set and shape properties are read once
' in the constructor. ModelId is read from the XML on every call. TextBody is wrapped on first
' access and then reused. ModelId can be matched with the source and destination ids of
' connections in the same data model.
Imports DocumentFormat.OpenXml.Packaging
Imports D = DocumentFormat.OpenXml.Drawing.Diagrams

Namespace PowerPoint2013Wrapper.Diagram
    Public Class Point
        Inherits Wrapper(Of D.Point)

        Private ReadOnly _type As D.PointValues
        Private ReadOnly _propertySet As PropertySet
        Private ReadOnly _shapeProperties As ShapeProperties
        Private _textBody As TextBody

        Public Sub New(document As PresentationDocument, source As D.Point)

            MyBase.New(document, source)

            If source.Type IsNot Nothing Then
                _type = source.Type.Value
            Else
                ' Assigning Nothing gives the default value of PointValues, so an absent type
                ' reads the same as that default.
                _type = Nothing
            End If
            If source.PropertySet IsNot Nothing Then
                _propertySet = New PropertySet(document, source.PropertySet)
            End If
            If source.ShapeProperties IsNot Nothing Then
                _shapeProperties = New ShapeProperties(document, source.ShapeProperties)
            End If

        End Sub

        Public ReadOnly Property Type As D.PointValues
            Get
                Return _type
            End Get
        End Property

        Public ReadOnly Property PropertySet As PropertySet
            Get
                Return _propertySet
            End Get
        End Property

        Public ReadOnly Property ShapeProperties As ShapeProperties
            Get
                Return _shapeProperties
            End Get
        End Property

        Public ReadOnly Property TextBody As TextBody
            Get

                ' A text body removed from the XML makes this return Nothing even after a wrapper
                ' was cached. Otherwise the first wrapper created is reused, still bound to its
                ' original element.
                If Source.TextBody Is Nothing Then
                    Return Nothing
                Else
                    If _textBody Is Nothing Then
                        _textBody = New TextBody(Me.Document, Source.TextBody)
                    End If
                    Return _textBody
                End If

            End Get
        End Property

        Public ReadOnly Property ModelId As String
            Get
                ' An absent model id returns an empty string rather than Nothing.
                If Source.ModelId Is Nothing Then
                    Return String.Empty
                Else
                    Return Source.ModelId.Value
                End If
            End Get
        End Property
    End Class
End Namespace
