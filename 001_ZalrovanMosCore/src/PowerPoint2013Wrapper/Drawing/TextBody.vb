' Wraps a DrawingML a:txBody element, exposing its body properties and paragraphs as wrapper
' objects that are built on first access and then reused, and joining the paragraph texts into one
' string. Each property first checks the underlying element and returns Nothing when the child is
' absent; only then does it consult its cache. Text relies on Paragraphs, so its result reflects
' the paragraphs as they were when Text was first read.
Imports System.Text
Imports DocumentFormat.OpenXml.Drawing
Imports Zalrovan.Mos.Core.PowerPoint2013Wrapper

Namespace PowerPoint2013Wrapper.Drawing

    Public Class TextBody
        Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.TextBody)

        Private _bodyProperties As BodyProperties
        Private _paragraphs As Paragraphs
        ''' <summary>
        ''' Nothing means not yet computed; once filled, Text never rebuilds it, even if the
        ''' paragraphs change later.
        ''' </summary>
        Private _text As String = Nothing

        Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Drawing.TextBody)
            MyBase.New(document, source)
        End Sub

        ''' <summary>
        ''' <a:bodyPr>
        ''' </summary>
        Public ReadOnly Property BodyProperties As BodyProperties
            Get
                If Source.BodyProperties Is Nothing Then
                    Return Nothing
                End If
                If _bodyProperties Is Nothing Then
                    _bodyProperties = New BodyProperties(Document, Source.BodyProperties)
                End If
                Return _bodyProperties
            End Get
        End Property

        ''' <summary>
        ''' <a:p>
        ''' </summary>
        Public ReadOnly Property Paragraphs As Paragraphs
            Get
                ' Checked on every read, so the property returns Nothing whenever no a:p children
                ' exist, even if a wrapper was cached earlier.
                If Source.Elements(Of DocumentFormat.OpenXml.Drawing.Paragraph).Count = 0 Then
                    Return Nothing
                End If
                If _paragraphs Is Nothing Then
                    _paragraphs = New Paragraphs(Document, Me)
                End If
                Return _paragraphs
            End Get
        End Property

        ''' <summary>
        ''' テキスト全文
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                If _text Is Nothing Then
                    ' With no paragraphs, the empty string is returned and _text stays Nothing, so
                    ' the check repeats on the next read.
                    If Paragraphs Is Nothing Then Return String.Empty
                    Dim sb = New StringBuilder
                    For Each para In Paragraphs
                        sb.Append(para.Text)
                        ' Line breaks go only between paragraphs: paragraphs "A" and "B" give "A",
                        ' a newline, then "B", with no trailing break.
                        If Not para.Equals(Paragraphs.LastOrDefault) Then
                            sb.AppendLine()
                        End If
                    Next
                    _text = sb.ToString()
                End If
                Return _text
            End Get
        End Property

    End Class
End Namespace
