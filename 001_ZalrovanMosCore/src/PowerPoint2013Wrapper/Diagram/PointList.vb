' Turns a diagram point list into a collection holding one Point wrapper per point element, in
' document order. An empty list gives an empty collection.
Imports DocumentFormat.OpenXml.Packaging
Imports D = DocumentFormat.OpenXml.Drawing.Diagrams

Namespace PowerPoint2013Wrapper.Diagram

    Public Class PointList
        Inherits ListWrapper(Of D.PointList, Point)

        Public Sub New(document As PresentationDocument, source As D.PointList)
            MyBase.New(document, source)

            For Each elm In source.Elements(Of D.Point)
                Me.Add(New Point(document, elm))
            Next

        End Sub
    End Class

End Namespace
