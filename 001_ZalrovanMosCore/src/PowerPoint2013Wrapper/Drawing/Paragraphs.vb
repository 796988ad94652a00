Namespace PowerPoint2013Wrapper.Drawing

    ''' <summary>
    ''' Lists the paragraphs (a:p) of a text body in document order. One constructor serves each of
    ''' the three text body wrappers.
    ''' </summary>
    Public Class Paragraphs
        Inherits ListWrapper(Of DocumentFormat.OpenXml.OpenXmlCompositeElement, Paragraph)

        Public Sub New(document As PresentationDocument, owner As Presentation.TextBody)
            MyBase.New(document, owner.Source)
            Initialize()
        End Sub

        Public Sub New(document As PresentationDocument, owner As TextBody)
            MyBase.New(document, owner.Source)
            Initialize()
        End Sub

        Public Sub New(document As PresentationDocument, owner As OpenXml.Office.Drawing.TextBody)
            MyBase.New(document, owner.Source)
            Initialize()
        End Sub

        Private Sub Initialize()
            ' A shape without a text body wraps Nothing, and its list stays empty.
            If Source Is Nothing Then Return
            For Each para In Source.Elements(Of DocumentFormat.OpenXml.Drawing.Paragraph)()
                Add(New Paragraph(Document, para))
            Next
        End Sub
    End Class

End Namespace
