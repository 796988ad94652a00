' Wraps a string reference, building wrappers for its formula and cached strings once in the
' constructor. Both wrappers receive the same document and slide.
Imports DocumentFormat.OpenXml.Packaging
Imports C = DocumentFormat.OpenXml.Drawing.Charts

Namespace PowerPoint2013Wrapper.Charts
    Public Class StringReference
        Inherits Wrapper(Of C.StringReference)

        Private ReadOnly _slide As Zalrovan.Mos.Core.PowerPoint2013Wrapper.Presentation.Slide
        Private ReadOnly _formula As Formula
        Private ReadOnly _stringCache As StringCache

        Public Sub New(document As PresentationDocument, slide As Zalrovan.Mos.Core.PowerPoint2013Wrapper.Presentation.Slide, source As C.StringReference)
            MyBase.New(document, source)
            _slide = slide
            ' Each child is optional and checked on its own. A reference may expose a formula with
            ' no cache, a cache with no formula, both or neither. Absent ones stay Nothing.
            If source.Formula IsNot Nothing Then
                _formula = New Formula(document, slide, source.Formula)
            End If
            If source.StringCache IsNot Nothing Then
                _stringCache = New StringCache(document, slide, source.StringCache)
            End If
        End Sub

        Public ReadOnly Property Formula As Formula
            Get
                Return _formula
            End Get
        End Property

        Public ReadOnly Property StringCache As StringCache
            Get
                Return _stringCache
            End Get
        End Property
    End Class
End Namespace
