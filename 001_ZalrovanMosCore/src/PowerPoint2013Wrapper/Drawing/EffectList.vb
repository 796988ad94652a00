Namespace PowerPoint2013Wrapper.Drawing

    ''' <summary>
    ''' Wraps an effect list (a:effectLst).
    ''' </summary>
    Public Class EffectList
        Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.EffectList)

        ''' <summary>
        ''' Forwards the document and a:effectLst element to the base Wrapper, which exposes them as
        ''' Document and Source.
        ''' </summary>
        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Drawing.EffectList)
            MyBase.New(document, source)
        End Sub
    End Class

End Namespace
