' Copies a diagram direction value once at construction, falling back to Normal when the attribute
' is absent.
Imports DocumentFormat.OpenXml.Packaging
Imports D = DocumentFormat.OpenXml.Drawing.Diagrams

Namespace PowerPoint2013Wrapper.Diagram
    Public Class Direction
        Inherits Wrapper(Of D.Direction)

        Private ReadOnly _val As D.DirectionValues = D.DirectionValues.Normal

        Public Sub New(document As PresentationDocument, source As D.Direction)

            MyBase.New(document, source)
            ' The value is read only here, so later changes to the XML are not seen.
            If source.Val IsNot Nothing Then _val = source.Val.Value
        End Sub

        Public ReadOnly Property Val As D.DirectionValues
            Get
                Return _val
            End Get
        End Property
    End Class
End Namespace
