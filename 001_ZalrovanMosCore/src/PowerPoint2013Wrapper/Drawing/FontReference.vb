' Wraps a DrawingML font reference and gives its font collection index and its scheme color, which
' comes as a SchemeColor wrapper built lazily.
Namespace PowerPoint2013Wrapper.Drawing

    Public Class FontReference
        Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.FontReference)

        Private _schemeColor As SchemeColor

        Public Sub New(ByVal document As PresentationDocument, ByVal source As DocumentFormat.OpenXml.Drawing.FontReference)
            MyBase.New(document, source)
        End Sub

        Public ReadOnly Property Index As DocumentFormat.OpenXml.Drawing.FontCollectionIndexValues
            Get
                ' An absent index comes back as the library's None member rather than Nothing, so
                ' callers always get an enum value.
                If Source.Index Is Nothing Then Return DocumentFormat.OpenXml.Drawing.FontCollectionIndexValues.None

                Return Source.Index.Value
            End Get
        End Property

        Public ReadOnly Property SchemeColor As SchemeColor
            Get
                If Source.SchemeColor Is Nothing Then Return Nothing
                ' Created on the first read that finds a scheme color and then reused. The
                ' presence check above still runs first on every read.
                If _schemeColor Is Nothing Then _schemeColor = New SchemeColor(Document, Source.SchemeColor)

                Return _schemeColor
            End Get
        End Property
    End Class

End Namespace
