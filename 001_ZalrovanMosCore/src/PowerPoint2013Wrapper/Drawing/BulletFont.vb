Namespace PowerPoint2013Wrapper.Drawing

    ''' <summary>
    ''' Wraps a bullet font (a:buFont).
    ''' </summary>
    Public Class BulletFont
        Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.BulletFont)

        ''' <summary>
        ''' Only forwards the document and a:buFont element to the base Wrapper; this class adds no
        ''' members.
        ''' </summary>
        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Drawing.BulletFont)
            MyBase.New(document, source)
        End Sub
    End Class

End Namespace
