' Wraps a graphic data element and turns its payload into chart, diagram or table wrappers. Charts
' and diagram references are resolved once in the constructor; the chart is found by following its
' relationship id through the owning slide's parts. The table is built lazily on first read. The
' slide passed in must be the one that contains this element, because the chart lookup searches
' only that slide's related parts.
Imports Zalrovan.Mos.Core.PowerPoint2013Wrapper.Presentation
Imports Zalrovan.Mos.Core.PowerPoint2013Wrapper.Charts
Imports DocumentFormat.OpenXml.Packaging
Imports System.Linq

Namespace PowerPoint2013Wrapper.Drawing

    Public Class GraphicData
        Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.GraphicData)

        Private ReadOnly _slide As Slide
        Private ReadOnly _chartSpace As ChartSpace
        Private ReadOnly _diagram As Diagram.RelationshipIds

        Private _table As Table

        Public Sub New(document As PresentationDocument, slide As Slide, source As DocumentFormat.OpenXml.Drawing.GraphicData)
            MyBase.New(document, source)
            _slide = slide

            ' Only the first chart reference is resolved. If none of the slide's parts match,
            ' Chart stays Nothing.
            If source.Elements(Of DocumentFormat.OpenXml.Drawing.Charts.ChartReference)().FirstOrDefault IsNot Nothing Then _chartSpace = NewChartSpace(document, slide, source.Elements(Of DocumentFormat.OpenXml.Drawing.Charts.ChartReference)().FirstOrDefault)
            If source.Elements(Of DocumentFormat.OpenXml.Drawing.Diagrams.RelationshipIds)().FirstOrDefault IsNot Nothing Then _diagram = New Diagram.RelationshipIds(document, slide, source.Elements(Of DocumentFormat.OpenXml.Drawing.Diagrams.RelationshipIds)().FirstOrDefault)
        End Sub

        ''' <summary>
        ''' Scans the slide part's related parts for the one whose relationship id equals the
        ''' reference's id. For example, a reference to "rId2" picks the pair registered as "rId2".
        ''' </summary>
        Private Function NewChartSpace(document As PresentationDocument, slide As Slide, chartReference As DocumentFormat.OpenXml.Drawing.Charts.ChartReference) As Charts.ChartSpace
            For Each Parts In slide.Source.SlidePart.Parts
                ' String.Equals here is an ordinal, case-sensitive comparison.
                If Not String.Equals(Parts.RelationshipId, chartReference.Id.Value) Then Continue For

                If Not TypeOf Parts.OpenXmlPart Is ChartPart Then Continue For

                Dim cp = DirectCast(Parts.OpenXmlPart, ChartPart)
                If cp.ChartSpace Is Nothing Then Continue For
                ' A chart part that lacks a ChartSpace or has no Chart element is skipped, and the
                ' loop keeps looking instead of failing.
                If cp.ChartSpace.Elements(Of DocumentFormat.OpenXml.Drawing.Charts.Chart)().Count = 0 Then Continue For

                Return New Charts.ChartSpace(document, slide, cp.ChartSpace)
            Next

            Return Nothing
        End Function

        Public ReadOnly Property Chart As Charts.ChartSpace
            Get
                Return _chartSpace
            End Get
        End Property

        Public ReadOnly Property RelationshipIds As Diagram.RelationshipIds
            Get
                Return _diagram
            End Get
        End Property

        Public ReadOnly Property Table As Table
            Get
                If Source.Elements(Of DocumentFormat.OpenXml.Drawing.Table)().Count = 0 Then Return Nothing
                ' Built once from the first table child and reused on later reads.
                If _table Is Nothing Then _table = New Table(Document, Source.Elements(Of DocumentFormat.OpenXml.Drawing.Table)().FirstOrDefault)

                Return _table
            End Get
        End Property


    End Class

End Namespace
