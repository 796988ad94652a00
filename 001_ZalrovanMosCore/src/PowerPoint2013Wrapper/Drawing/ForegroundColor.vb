' Wraps a DrawingML foreground color and hands out its scheme color as a SchemeColor wrapper built
' on first use.
Namespace PowerPoint2013Wrapper.Drawing

    Public Class ForegroundColor
        Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.ForegroundColor)

        Private _schemeColor As SchemeColor


        Public Sub New(ByVal document As PresentationDocument, ByVal source As DocumentFormat.OpenXml.Drawing.ForegroundColor)
            MyBase.New(document, source)
        End Sub

        Public ReadOnly Property SchemeColor As SchemeColor
            Get
                If Source.SchemeColor Is Nothing Then Return Nothing
                ' Built once and reused, so repeated reads return the same wrapper. While the
                ' element has no scheme color, Nothing is returned instead.
                If _schemeColor Is Nothing Then _schemeColor = New SchemeColor(Document, Source.SchemeColor)

                Return _schemeColor
            End Get
        End Property


    End Class

End Namespace
