
' Wraps a chart number reference, eagerly wrapping its formula and its cached numbers so both are
' ready once construction finishes. The slide is passed to both child wrappers.
Namespace PowerPoint2013Wrapper.Charts
	Public Class NumberReference
		Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.Charts.NumberReference)

		Private ReadOnly _slide As Presentation.Slide
		Private ReadOnly _formula As Formula
		Private ReadOnly _numberingCache As NumberingCache

		Public Sub New(document As PresentationDocument, slide As Presentation.Slide, src As DocumentFormat.OpenXml.Drawing.Charts.NumberReference)
			MyBase.New(document, src)
			_slide = slide

            ' Either child may be missing; its field then stays Nothing and the matching property
            ' returns Nothing.
            If src.Formula IsNot Nothing Then
                _formula = New Formula(document,slide,src.Formula)
            End If
            If src.NumberingCache IsNot Nothing Then
                _numberingCache = New NumberingCache(document,slide, src.NumberingCache)
            End If
        End Sub
        Public ReadOnly Property Formula As Formula
            Get
                Return _formula
            End Get
        End Property

        Public ReadOnly Property NumberingCache As NumberingCache
            Get
                Return _numberingCache
            End Get
        End Property
    End Class

End Namespace
