' Wraps a DrawingML gradient fill and exposes its stop list, path or linear shading, and tile
' rectangle as wrapper objects. The stop list wrapper is built once and cached. The other three
' are rebuilt from the first matching child element on every read. Each property first checks the
' wrapped element and answers Nothing when the child is absent.
Namespace PowerPoint2013Wrapper.Drawing

    Public Class GradientFill

        Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.GradientFill)

        Private _gradientStopList As GradientStopList
        Private _pathGradientFill As PathGradientFill
        Private _tileRectangle As TileRectangle
        Private _linearGradientFill As LinearGradientFill

        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Drawing.GradientFill)
            MyBase.New(document, source)
        End Sub

        Public ReadOnly Property GradientStopList As GradientStopList
            Get
                If Source.GradientStopList Is Nothing Then Return Nothing
                ' Cached after the first successful read, so later reads share one
                ' GradientStopList and its GradientStop items.
                If _gradientStopList Is Nothing Then _gradientStopList = New GradientStopList(Document, Source.GradientStopList)

                Return _gradientStopList
            End Get
        End Property

        Public ReadOnly Property PathGradientFill As PathGradientFill
            Get
                If Source.Elements(Of DocumentFormat.OpenXml.Drawing.PathGradientFill)().Count = 0 Then Return Nothing
                ' When a path gradient child exists, a new wrapper replaces the field on each
                ' read, so two reads return distinct objects. Only the first such child is used.
                If Source.Elements(Of DocumentFormat.OpenXml.Drawing.PathGradientFill)().FirstOrDefault() IsNot Nothing Then _pathGradientFill = New PathGradientFill(Document, Source.Elements(Of DocumentFormat.OpenXml.Drawing.PathGradientFill)().FirstOrDefault)

                Return _pathGradientFill
            End Get
        End Property

        Public ReadOnly Property TileRectangle As TileRectangle
            Get
                If Source.Elements(Of DocumentFormat.OpenXml.Drawing.TileRectangle)().Count = 0 Then Return Nothing
                ' Same pattern as PathGradientFill: only the first tile rectangle child is
                ' wrapped, afresh on each read.
                If Source.Elements(Of DocumentFormat.OpenXml.Drawing.TileRectangle)().FirstOrDefault() IsNot Nothing Then _tileRectangle = New TileRectangle(Document, Source.Elements(Of DocumentFormat.OpenXml.Drawing.TileRectangle)().FirstOrDefault)

                Return _tileRectangle
            End Get
        End Property


        Public ReadOnly Property LinearGradientFill As LinearGradientFill
            Get
                If Source.Elements(Of DocumentFormat.OpenXml.Drawing.LinearGradientFill)().Count = 0 Then Return Nothing
                ' Only the first linear gradient child is wrapped, and the field is overwritten on
                ' each read that finds one.
                If Source.Elements(Of DocumentFormat.OpenXml.Drawing.LinearGradientFill)().FirstOrDefault() IsNot Nothing Then _linearGradientFill = New LinearGradientFill(Document, Source.Elements(Of DocumentFormat.OpenXml.Drawing.LinearGradientFill)().FirstOrDefault)

                Return _linearGradientFill
            End Get
        End Property
    End Class

End Namespace
