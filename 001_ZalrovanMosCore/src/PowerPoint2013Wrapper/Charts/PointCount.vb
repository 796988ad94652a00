' Reads the point count attribute of a chart cache element on demand, without caching it.
Imports DocumentFormat.OpenXml.Packaging
Imports C = DocumentFormat.OpenXml.Drawing.Charts

Namespace PowerPoint2013Wrapper.Charts
    Public Class PointCount
        Inherits Wrapper(Of C.PointCount)

        Private ReadOnly _slide As Zalrovan.Mos.Core.PowerPoint2013Wrapper.Presentation.Slide

        Public Sub New(document As PresentationDocument, slide As Zalrovan.Mos.Core.PowerPoint2013Wrapper.Presentation.Slide, source As C.PointCount)
            MyBase.New(document, source)
            _slide = slide
        End Sub

        Public ReadOnly Property Value As UInt32
            Get
                ' An absent attribute, or one with no value, yields Nothing, which a UInt32
                ' property returns as 0. A missing count and a count of zero therefore look the
                ' same.
                If Me.Source.Val Is Nothing OrElse Not Me.Source.Val.HasValue Then
                    Return Nothing
                Else
                    Return Me.Source.Val.Value
                End If
            End Get
        End Property

    End Class

End Namespace
