' Wraps a click hyperlink and resolves its relationship id to a target Uri by searching the
' hyperlink relationships of the slide that contains it.
Imports System.Linq

Namespace PowerPoint2013Wrapper.Drawing

    Public Class HyperlinkOnClick
        Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.HyperlinkOnClick)

        Private _hyperlink As Uri = Nothing

        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Drawing.HyperlinkOnClick)
            MyBase.New(document, source)
        End Sub

        Public ReadOnly Property Id As String
            Get
                If Source.Id Is Nothing Then Return Nothing

                Return Source.Id.Value
            End Get
        End Property

        Public ReadOnly Property Hyperlink As Uri
            Get
                If Id Is Nothing Then Return Nothing

                If _hyperlink Is Nothing Then
                    ' Resolution needs an enclosing Slide element. Outside a slide, for example
                    ' inside a layout, no Uri is returned.
                    Dim slide = Source.Ancestors(Of DocumentFormat.OpenXml.Presentation.Slide)().FirstOrDefault
                    If slide Is Nothing Then Return Nothing
                    For Each referee In slide.SlidePart.HyperlinkRelationships
                        ' Id.Equals is ordinal and case-sensitive, and the first matching
                        ' relationship wins.
                        If Id.Equals(referee.Id) Then
                            ' Only a found Uri is cached. When nothing matches, the search runs
                            ' again on the next read.
                            _hyperlink = referee.Uri
                            Exit For
                        End If
                    Next
                End If

                Return _hyperlink
            End Get
        End Property

    End Class
End Namespace
