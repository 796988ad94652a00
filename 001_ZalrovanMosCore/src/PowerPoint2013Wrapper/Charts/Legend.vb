
' Wraps a chart legend and exposes its position through a cached LegendPosition wrapper. A legend
' with no position child returns Nothing rather than a wrapper reporting the Right default.
Namespace PowerPoint2013Wrapper.Charts
    Public Class Legend
        Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.Charts.Legend)


        Public Sub New(document As PresentationDocument, src As DocumentFormat.OpenXml.Drawing.Charts.Legend)
            MyBase.New(document, src)
        End Sub

        Private _legendPosition As LegendPosition
        Public ReadOnly Property LegendPosition As LegendPosition
            Get
                If Source.LegendPosition Is Nothing Then Return Nothing
                If _legendPosition Is Nothing Then _legendPosition = New LegendPosition(Document,Source.LegendPosition)
                Return _legendPosition
            End Get
        End Property
    End Class
End Namespace
