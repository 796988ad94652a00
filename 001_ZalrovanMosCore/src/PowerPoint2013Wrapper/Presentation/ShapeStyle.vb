' Wraps a shape's style element, exposing its line, fill, effect and font references as lazily
' created wrappers. Each property returns Nothing while its reference element is absent. Otherwise
' it builds the wrapper once and reuses it on later reads.
Imports System.ComponentModel
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Drawing
Imports DocumentFormat.OpenXml.Presentation
Imports Zalrovan.Mos.Core.PowerPoint2013Wrapper
Imports Zalrovan.Mos.Core.PowerPoint2013Wrapper.Drawing

Namespace PowerPoint2013Wrapper.Presentation
    Public Class ShapeStyle
        Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.ShapeStyle)
        
        Private _lineReference As Drawing.LineReference
        Private _fillReference As Drawing.FillReference
        Private _effectReference As Drawing.EffectReference
        Private _fontReference As Drawing.FontReference

        ''' <summary>
        ''' Presence is re-checked on each read, but a wrapper already cached keeps pointing to the
        ''' element it was first made from, even if that element is later replaced.
        ''' </summary>
        Public ReadOnly Property LineReference As Drawing.LineReference
            Get
                If Source.LineReference Is Nothing Then Return Nothing
                If _lineReference Is Nothing Then _lineReference = New Drawing.LineReference(Document, Source.LineReference)
                Return _lineReference
            End Get
        End Property

        Public ReadOnly Property FillReference As Drawing.FillReference
            Get
                If Source.FillReference Is Nothing Then Return Nothing
                If _fillReference Is Nothing Then _fillReference = New Drawing.FillReference(Document, Source.FillReference)
                Return _fillReference
            End Get
        End Property

        Public ReadOnly Property EffectReference As Drawing.EffectReference
            Get
                If Source.EffectReference Is Nothing Then Return Nothing
                If _effectReference Is Nothing Then _effectReference = New Drawing.EffectReference(Document, Source.EffectReference)
                Return _effectReference
            End Get
        End Property

        ''' <summary>
        ''' All four references are required children in a schema-valid style element, so the
        ''' Nothing branches only matter for incomplete input.
        ''' </summary>
        Public ReadOnly Property FontReference As Drawing.FontReference
            Get
                If Source.FontReference Is Nothing Then Return Nothing
                If _fontReference Is Nothing Then _fontReference = New Drawing.FontReference(Document, Source.FontReference)
                Return _fontReference
            End Get
        End Property

        
        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Presentation.ShapeStyle)
            MyBase.New(document, source)
        End Sub
    End Class
End Namespace
