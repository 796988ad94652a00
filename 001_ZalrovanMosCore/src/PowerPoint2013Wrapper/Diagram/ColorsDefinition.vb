' Wraps a diagram colors definition and, at construction, builds the category list wrapper from
' the first category list element found.
Imports DocumentFormat.OpenXml.Packaging
Imports D = DocumentFormat.OpenXml.Drawing.Diagrams

Namespace PowerPoint2013Wrapper.Diagram
    Public Class ColorsDefinition
        Inherits Wrapper(Of D.ColorsDefinition)

        Private ReadOnly _colorTransformCategories As ColorTransformCategories

        Public Sub New(document As PresentationDocument, source As D.ColorsDefinition)

            MyBase.New(document, source)
            ' The lookup goes through the part that owns the source element, so the source must be
            ' the root of a loaded diagram colors part. When no category list exists, the property
            ' stays Nothing.
            If source.DiagramColorsPart.ColorsDefinition.Elements(Of D.ColorTransformCategories).Count() <> 0 Then
                _colorTransformCategories = New ColorTransformCategories(document,
                    source.DiagramColorsPart.ColorsDefinition.Elements(Of D.ColorTransformCategories).FirstOrDefault())
            End If

        End Sub

        Public ReadOnly Property ColorTransformCategories As ColorTransformCategories
            Get
                Return _colorTransformCategories
            End Get
        End Property

    End Class
End Namespace
