' Reads the Y rotation attribute of a 3-D view as an unsigned 16-bit value each time it is
' requested, with no caching.
Imports DocumentFormat.OpenXml.Packaging
Imports C = DocumentFormat.OpenXml.Drawing.Charts

Namespace PowerPoint2013Wrapper.Charts
    Public Class RotateY
        Inherits Wrapper(Of C.RotateY)

        Public Sub New(document As PresentationDocument, source As C.RotateY)
            MyBase.New(document, source)
        End Sub

        Public ReadOnly Property Val As UShort
            Get
                ' An absent attribute returns Nothing, which becomes 0 for UShort.
                If Me.Source.Val Is Nothing Then
                    Return Nothing
                Else
                    Return Me.Source.Val.Value
                End If
            End Get
        End Property
    End Class

End Namespace
