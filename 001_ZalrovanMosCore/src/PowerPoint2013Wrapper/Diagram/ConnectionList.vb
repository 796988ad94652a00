Imports DocumentFormat.OpenXml.Packaging
Imports OpenXml = DocumentFormat.OpenXml.Drawing.Diagrams

Namespace PowerPoint2013Wrapper.Diagram

    ''' <summary>
    ''' All connections in document order, with duplicates kept. An empty source gives an empty
    ''' list.
    ''' </summary>
    Public Class ConnectionList
        Inherits ListWrapper(Of OpenXml.ConnectionList, Connection)

        Public Sub New(document As PresentationDocument, source As OpenXml.ConnectionList)
            MyBase.New(document, source)

            For Each connection In source.Elements(Of OpenXml.Connection)
                Me.Add(New Connection(document, connection))
            Next
        End Sub
    End Class
End Namespace
