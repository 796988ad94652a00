' Turns a diagram connection list into a collection holding one Connection wrapper per connection
' element, in document order. An empty list gives an empty collection.
Imports DocumentFormat.OpenXml.Packaging
Imports D = DocumentFormat.OpenXml.Drawing.Diagrams

Namespace PowerPoint2013Wrapper.Diagram

    Public Class ConnectionList
        Inherits ListWrapper(Of D.ConnectionList, Connection)

        Public Sub New(document As PresentationDocument, source As D.ConnectionList)
            MyBase.New(document, source)

            For Each connection In source.Elements(Of D.Connection)
                Me.Add(New Connection(document, connection))
            Next
        End Sub
    End Class
End Namespace
