Namespace PowerPoint2013Wrapper.Drawing

    ''' <summary>
    ''' Wraps a preset geometry (a:prstGeom).
    ''' </summary>
    Public Class PresetGeometry
        Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.PresetGeometry)

        ''' <summary>
        ''' Passes the document and a:prstGeom element to the base Wrapper; this class adds no state
        ''' of its own.
        ''' </summary>
        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Drawing.PresetGeometry)
            MyBase.New(document, source)
        End Sub
    End Class

End Namespace
