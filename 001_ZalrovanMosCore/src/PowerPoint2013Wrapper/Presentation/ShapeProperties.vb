' Wraps a shape's spPr element, giving lazy access to its transform, geometry, effect list, fills
' and outline. Each property first checks that a matching direct child exists and returns Nothing
' if not. Otherwise it wraps the first such child and caches that wrapper for later reads. The
' schema lets spPr hold a single geometry choice and a single fill choice. So in a valid document
' at most one of PresetGeometry and CustomGeometry is set, and at most one of SolidFill and
' PatternFill.
Imports DocumentFormat.OpenXml.Drawing
Imports Zalrovan.Mos.Core.PowerPoint2013Wrapper
Imports Zalrovan.Mos.Core.PowerPoint2013Wrapper.Drawing
Namespace PowerPoint2013Wrapper.Presentation
    Public Class ShapeProperties
        Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.ShapeProperties)
        Private _transform2D As Drawing.Transform2D
        Private _presetGeometry As Drawing.PresetGeometry
        Private _customGeometry As Drawing.CustomGeometry
        Private _effectList As Drawing.EffectList
        Private _solidFill As Drawing.SolidFill
        Private _outLine As Drawing.Outline
        Private _patternFill As Drawing.PatternFill

        ''' <summary>
        ''' Uses the typed child accessor, while the other properties count direct children of a
        ''' given type; in both cases an element nested deeper isn't found.
        ''' </summary>
        Public ReadOnly Property Transform2D As Drawing.Transform2D
            Get
                If Source.Transform2D Is Nothing Then Return Nothing
                If _transform2D Is Nothing Then _transform2D = New Drawing.Transform2D(Document, Source.Transform2D)
                Return _transform2D
            End Get
        End Property

        ''' <summary>
        ''' The count enumerates the children on every read. After the first build, the cached
        ''' wrapper is returned even if the element has since been replaced.
        ''' </summary>
        Public ReadOnly Property PresetGeometry As Drawing.PresetGeometry
            Get
                If Source.Elements(Of DocumentFormat.OpenXml.Drawing.PresetGeometry)().Count = 0 Then
                    Return Nothing
                End If
                If _presetGeometry Is Nothing Then _presetGeometry = New Drawing.PresetGeometry(Document, Source.Elements(Of DocumentFormat.OpenXml.Drawing.PresetGeometry)().FirstOrDefault)
                Return _presetGeometry
            End Get
        End Property

        Public ReadOnly Property CustomGeometry As Drawing.CustomGeometry
            Get

                If Source.Elements(Of DocumentFormat.OpenXml.Drawing.CustomGeometry)().Count = 0 Then
                    Return Nothing
                End If
                
                ' GetFirstChild finds the same element that FirstOrDefault over Elements finds in
                ' the sibling properties.
                If _customGeometry Is Nothing Then _customGeometry = New Drawing.CustomGeometry(Document, Source.GetFirstChild(Of DocumentFormat.OpenXml.Drawing.CustomGeometry))
                Return _customGeometry
            End Get
        End Property

        Public ReadOnly Property EffectList As Drawing.EffectList
            Get
                If Source.Elements(Of DocumentFormat.OpenXml.Drawing.EffectList)().Count = 0 Then
                    Return Nothing
                End If

                If _effectList Is Nothing Then _effectList = New Drawing.EffectList(Document, Source.Elements(Of DocumentFormat.OpenXml.Drawing.EffectList)().FirstOrDefault)

                Return _effectList
            End Get
        End Property

        Public ReadOnly Property SolidFill As Drawing.SolidFill
            Get
                If Source.Elements(Of DocumentFormat.OpenXml.Drawing.SolidFill)().Count = 0 Then
                    Return Nothing
                End If

                If _solidFill Is Nothing Then _solidFill = New Drawing.SolidFill(Document, Source.Elements(Of DocumentFormat.OpenXml.Drawing.SolidFill)().FirstOrDefault)

                Return _solidFill
            End Get
        End Property

        ''' <summary>
        ''' Nothing here only means spPr has no ln child; it says nothing about line settings coming
        ''' from the style.
        ''' </summary>
        Public ReadOnly Property OutLine As Drawing.Outline
            Get
                If Source.Elements(Of DocumentFormat.OpenXml.Drawing.Outline)().Count = 0 Then
                    Return Nothing
                End If

                If _outLine Is Nothing Then _outLine = New Drawing.Outline(Document, Source.Elements(Of DocumentFormat.OpenXml.Drawing.Outline)().FirstOrDefault)

                Return _outLine
            End Get
        End Property
        
        Public ReadOnly Property PatternFill As Drawing.PatternFill
            Get
                If Source.Elements(Of DocumentFormat.OpenXml.Drawing.PatternFill)().Count = 0 Then
                    Return Nothing
                End If

                If _patternFill Is Nothing Then _patternFill = New Drawing.PatternFill(Document, Source.Elements(Of DocumentFormat.OpenXml.Drawing.PatternFill)().FirstOrDefault)

                Return _patternFill
            End Get
        End Property
        
        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Presentation.ShapeProperties)
            MyBase.New(document, source)
        End Sub
    End Class
End Namespace
