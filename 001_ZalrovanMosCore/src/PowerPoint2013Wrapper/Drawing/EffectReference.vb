Namespace PowerPoint2013Wrapper.Drawing

    ''' <summary>
    ''' Wraps a style effect reference (a:effectRef).
    ''' </summary>
    Public Class EffectReference
        Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.EffectReference)

        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Drawing.EffectReference)
            MyBase.New(document, source)
        End Sub
    End Class

End Namespace
