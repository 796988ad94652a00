' Holds a diagram layout definition with its document, adding nothing beyond what the base wrapper
' provides.
Imports DocumentFormat.OpenXml.Packaging
Imports D = DocumentFormat.OpenXml.Drawing.Diagrams

Namespace PowerPoint2013Wrapper.Diagram
    Public Class LayoutDefinition
        Inherits Wrapper(Of D.LayoutDefinition)

        Public Sub New(document As PresentationDocument, source As D.LayoutDefinition)

            MyBase.New(document, source)

        End Sub

    End Class
End Namespace
