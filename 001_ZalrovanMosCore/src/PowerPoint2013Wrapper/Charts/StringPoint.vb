' Wraps one string point. Its index is read from the XML on each access, while the wrapper for its
' value child is built once in the constructor.
Imports DocumentFormat.OpenXml.Packaging
Imports C = DocumentFormat.OpenXml.Drawing.Charts

Namespace PowerPoint2013Wrapper.Charts
    Public Class StringPoint
        Inherits Wrapper(Of C.StringPoint)

        Private ReadOnly _slide As Zalrovan.Mos.Core.PowerPoint2013Wrapper.Presentation.Slide
        Private ReadOnly _numericValue As NumericValue

        Public Sub New(document As PresentationDocument, slide As Zalrovan.Mos.Core.PowerPoint2013Wrapper.Presentation.Slide, source As C.StringPoint)
            MyBase.New(document, source)
            _slide = slide
            ' Without a value child, NumericValue stays Nothing for the life of this wrapper.
            If source.NumericValue IsNot Nothing Then
                _numericValue = New NumericValue(document, slide, source.NumericValue)
            End If
        End Sub

        Public ReadOnly Property Index As UInt32
            Get
                ' A missing index returns Nothing, which is 0 for UInt32, the same as a real index
                ' of 0.
                If Me.Source.Index Is Nothing OrElse Not Me.Source.Index.HasValue Then
                    Return Nothing
                Else
                    Return Me.Source.Index.Value
                End If
            End Get
        End Property

        Public ReadOnly Property NumericValue As NumericValue
            Get
                Return _numericValue
            End Get
        End Property
    End Class

End Namespace
