Imports System.Text

Namespace PowerPoint2013Wrapper.Drawing

    ''' <summary>
    ''' Wraps a paragraph (a:p) and exposes its text.
    ''' </summary>
    Public Class Paragraph
        Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.Paragraph)

        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Drawing.Paragraph)
            MyBase.New(document, source)
        End Sub

        ''' <summary>
        ''' テキスト
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                ' As in Shape.Text, only the first a:t of each run counts, joined with no separator.
                ' Fields and line breaks are not runs, so they are skipped.
                Dim sb = New StringBuilder
                For Each r In Source.Elements(Of DocumentFormat.OpenXml.Drawing.Run)()
                    Dim t = r.Elements(Of DocumentFormat.OpenXml.Drawing.Text)().FirstOrDefault()
                    If t IsNot Nothing Then sb.Append(t.Text)
                Next
                Return sb.ToString()
            End Get
        End Property
    End Class

End Namespace
