' Turns an InkML brush element into a list of BrushProperty wrappers, one per brushProperty child,
' added in document order during construction.
Imports DocumentFormat.OpenXml.InkML

Namespace PowerPoint2013Wrapper.InkML
    Public Class Brush
        Inherits ListWrapper(Of DocumentFormat.OpenXml.InkML.Brush, BrushProperty)

        Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.InkML.Brush)
            MyBase.New(document, source)
            ' Only direct children are read; the list is built once and doesn't track later edits
            ' to the element.
            Using enumerator = source.Elements(Of DocumentFormat.OpenXml.InkML.BrushProperty)().GetEnumerator()
                While enumerator.MoveNext()
                    Dim prop = enumerator.Current
                    Me.Add(New BrushProperty(document, prop))
                End While
            End Using
        End Sub


    End Class
End Namespace
