' Exposes the left and top offsets of a DrawingML fill-to rectangle as plain integers, read live
' from the wrapped element on each access.
Namespace PowerPoint2013Wrapper.Drawing

    Public Class FillToRectangle
        Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.FillToRectangle)

        Public Sub New(ByVal document As PresentationDocument, ByVal source As DocumentFormat.OpenXml.Drawing.FillToRectangle)
            MyBase.New(document, source)
        End Sub

        Public ReadOnly Property Left As Integer
            Get
                ' Return Nothing in an Integer property yields 0, so an absent attribute reads the
                ' same as an explicit zero.
                If Source.Left Is Nothing Then Return Nothing

                Return Source.Left.Value
            End Get
        End Property

        Public ReadOnly Property Top As Integer
            Get
                If Source.Top Is Nothing Then Return Nothing

                Return Source.Top.Value
            End Get
        End Property
    End Class

End Namespace
