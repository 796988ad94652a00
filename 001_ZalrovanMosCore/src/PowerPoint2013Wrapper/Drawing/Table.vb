Namespace PowerPoint2013Wrapper.Drawing

    ''' <summary>
    ''' Wraps a table (a:tbl).
    ''' </summary>
    Public Class Table
        Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.Table)

        ''' <summary>
        ''' Forwards the document and a:tbl element to the base Wrapper; this class declares nothing
        ''' else.
        ''' </summary>
        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Drawing.Table)
            MyBase.New(document, source)
        End Sub
    End Class

End Namespace
