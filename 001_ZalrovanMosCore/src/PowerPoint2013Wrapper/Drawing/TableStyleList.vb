Namespace PowerPoint2013Wrapper.Drawing

    ''' <summary>
    ''' Wraps the table style list (a:tblStyleLst).
    ''' </summary>
    Public Class TableStyleList
        Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.TableStyleList)

        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Drawing.TableStyleList)
            MyBase.New(document, source)
        End Sub
    End Class

End Namespace
