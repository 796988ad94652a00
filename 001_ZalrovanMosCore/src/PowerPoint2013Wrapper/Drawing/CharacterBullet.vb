Namespace PowerPoint2013Wrapper.Drawing

    ''' <summary>
    ''' Wraps a character bullet (a:buChar).
    ''' </summary>
    Public Class CharacterBullet
        Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.CharacterBullet)

        ''' <summary>
        ''' Forwards the document and a:buChar element to the base Wrapper, which exposes them as
        ''' Document and Source.
        ''' </summary>
        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Drawing.CharacterBullet)
            MyBase.New(document, source)
        End Sub
    End Class

End Namespace
