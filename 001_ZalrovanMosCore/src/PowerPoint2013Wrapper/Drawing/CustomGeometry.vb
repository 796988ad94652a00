Namespace PowerPoint2013Wrapper.Drawing

    ''' <summary>
    ''' Wraps a custom geometry (a:custGeom).
    ''' </summary>
    Public Class CustomGeometry
        Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.CustomGeometry)

        ''' <summary>
        ''' Hands the document and a:custGeom element to the base Wrapper; no further state is kept
        ''' here.
        ''' </summary>
        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Drawing.CustomGeometry)
            MyBase.New(document, source)
        End Sub
    End Class

End Namespace
