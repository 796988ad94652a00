Namespace PowerPoint2013Wrapper.Drawing

    ''' <summary>
    ''' Wraps a diagram build step (a:bldDgm).
    ''' </summary>
    Public Class BuildDiagram
        Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.BuildDiagram)

        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Drawing.BuildDiagram)
            MyBase.New(document, source)
        End Sub
    End Class

End Namespace
