' Wraps a markup-compatibility AlternateContent block together with its branches. AlternateContent
' wraps its first Choice and its first Fallback eagerly in the constructor, and each of those in
' turn wraps the first p:transition it holds, also eagerly. Only AlternateContentChoice exposes a
' p:contentPart, which it builds lazily on first access. Choice or Fallback elements beyond the
' first are not wrapped, and the captured branches don't follow later edits to the block.
Imports P = DocumentFormat.OpenXml.Presentation

Namespace PowerPoint2013Wrapper.OpenXml

    Public Class AlternateContent
        Inherits Wrapper(Of DocumentFormat.OpenXml.AlternateContent)

        ''' <summary>
        ''' Either field stays Nothing when the block has no element of that kind, so callers must
        ''' check Choice and Fallback separately.
        ''' </summary>
        Private ReadOnly _alternateContentChoice As AlternateContentChoice
        Private ReadOnly _alternateContentFallback As AlternateContentFallback

        Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.AlternateContent)
            MyBase.New(document, source)

            ' Count enumerates the children to test for presence, and then FirstOrDefault takes
            ' the first; a block with two Choice elements yields only the first.
            If source.Elements(Of DocumentFormat.OpenXml.AlternateContentChoice).Count <> 0 Then
                _alternateContentChoice = New AlternateContentChoice(document, source.Elements(Of DocumentFormat.OpenXml.AlternateContentChoice)().FirstOrDefault)
            End If

            If source.Elements(Of DocumentFormat.OpenXml.AlternateContentFallback).Count <> 0 Then
                _alternateContentFallback = New AlternateContentFallback(document, source.Elements(Of DocumentFormat.OpenXml.AlternateContentFallback)().FirstOrDefault)
            End If
        End Sub

        Public ReadOnly Property Choice As AlternateContentChoice
            Get
                Return _alternateContentChoice
            End Get
        End Property

        Public ReadOnly Property Fallback As AlternateContentFallback
            Get
                Return _alternateContentFallback
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Wraps the Choice branch: its transition is captured at construction, while its content part
    ''' is wrapped on demand.
    ''' </summary>
    Public Class AlternateContentChoice
        Inherits Wrapper(Of DocumentFormat.OpenXml.AlternateContentChoice)

        Private ReadOnly _transition As Presentation.Transition
        ''' <summary>
        ''' Not ReadOnly, because ContentPart fills it on first access.
        ''' </summary>
        Private _contentPart As Presentation.ContentPart

        Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.AlternateContentChoice)
            MyBase.New(document, source)
            If source.Elements(Of P.Transition).Count <> 0 Then
                _transition = New Presentation.Transition(document, source.Elements(Of P.Transition).FirstOrDefault)
            End If
        End Sub

        ''' <summary>
        ''' transition
        ''' </summary>
        Public ReadOnly Property Transition As Presentation.Transition
            Get
                Return _transition
            End Get
        End Property

        ''' <summary>
        ''' contentPart
        ''' </summary>
        Public ReadOnly Property ContentPart As Presentation.ContentPart
            Get
                ' Rechecked on each read, so this returns Nothing when no p:contentPart is
                ' present, even after a wrapper was cached.
                If Source.Elements(Of P.ContentPart).Count = 0 Then
                    Return Nothing
                End If
                If _contentPart Is Nothing Then
                    _contentPart = New Presentation.ContentPart(Document, Source.Elements(Of P.ContentPart).FirstOrDefault)
                End If
                Return _contentPart
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Wraps the Fallback branch, which exposes only a transition, taken from its first
    ''' p:transition child at construction.
    ''' </summary>
    Public Class AlternateContentFallback
        Inherits Wrapper(Of DocumentFormat.OpenXml.AlternateContentFallback)

        Private ReadOnly _transition As Presentation.Transition

        Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.AlternateContentFallback)
            MyBase.New(document, source)
            If source.Elements(Of P.Transition).Count <> 0 Then
                _transition = New Presentation.Transition(document, source.Elements(Of P.Transition).FirstOrDefault)
            End If
        End Sub

        ''' <summary>
        ''' transition
        ''' </summary>
        Public ReadOnly Property Transition As Presentation.Transition
            Get
                Return _transition
            End Get
        End Property

    End Class
End Namespace
