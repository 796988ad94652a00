' Turns a diagram's color transform category list into a collection with one wrapper per category
' element. Each category's type and priority are copied into plain fields when it is wrapped.
' ColorsDefinition builds this list, and callers then enumerate it or read the copied values,
' which do not follow later XML edits.
Imports DocumentFormat.OpenXml.Packaging
Imports D = DocumentFormat.OpenXml.Drawing.Diagrams

Namespace PowerPoint2013Wrapper.Diagram

    Public Class ColorTransformCategories
        Inherits ListWrapper(Of D.ColorTransformCategories, ColorTransformCategory)

        Private ReadOnly _colorTransformCategories As IEnumerable(Of ColorTransformCategory)

        Public Sub New(document As PresentationDocument, source As D.ColorTransformCategories)
            MyBase.New(document, source)

            ' Categories are added in document order; an empty list element yields an empty
            ' collection.
            For Each colorTransformCategory In source.Elements(Of D.ColorTransformCategory)
                Me.Add(New ColorTransformCategory(document, colorTransformCategory))
            Next

        End Sub

    End Class

    Public Class ColorTransformCategory
        Inherits Wrapper(Of D.ColorTransformCategory)


        Private ReadOnly _type As String
        Private ReadOnly _priority As UInt32

        Public Sub New(document As PresentationDocument, source As D.ColorTransformCategory)

            MyBase.New(document, source)

            If source.Type IsNot Nothing Then
                _type = source.Type.Value
            End If

            ' An absent priority leaves 0 and an absent type leaves Nothing.
            If source.Priority IsNot Nothing Then
                _priority = source.Priority.Value
            End If

        End Sub

        Public ReadOnly Property Type As String
            Get
                Return _type
            End Get
        End Property

        Public ReadOnly Property Priority As UInt32
            Get
                Return _priority
            End Get
        End Property

    End Class
End Namespace
