' Wraps a sequence time node, copying its common time node, concurrent flag and next action into
' read-only fields once in the constructor. Later edits to the underlying element aren't
' reflected.
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Drawing
Imports DocumentFormat.OpenXml.Presentation
Imports Zalrovan.Mos.Core.PowerPoint2013Wrapper
Namespace PowerPoint2013Wrapper.Presentation
    Public Class SequenceTimeNode
        Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.SequenceTimeNode)

        Private ReadOnly _commonTimeNode As CommonTimeNode
        ''' <summary>
        ''' Left at False when the attribute is absent, so absence can't be told apart from an
        ''' explicit false.
        ''' </summary>
        Private ReadOnly _concurrent As Boolean = Nothing
        ''' <summary>
        ''' Keeps the type's default value when the attribute is absent.
        ''' </summary>
        Private ReadOnly _nextAction As NextActionValues = Nothing

        Public ReadOnly Property CommonTimeNode As CommonTimeNode
            Get
                Return _commonTimeNode
            End Get
        End Property

        Public ReadOnly Property Concurrent As Boolean
            Get
                Return _concurrent
            End Get
        End Property

        Public ReadOnly Property NextAction As NextActionValues
            Get
                Return _nextAction
            End Get
        End Property

        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Presentation.SequenceTimeNode)
            MyBase.New(document, source)
            ' CommonTimeNode stays Nothing when the element is missing.
            If Not source.CommonTimeNode Is Nothing Then
                _commonTimeNode = New CommonTimeNode(document, source.CommonTimeNode)
            End If

            If Not source.Concurrent Is Nothing Then
                _concurrent = source.Concurrent.Value
            End If

            If Not source.NextAction Is Nothing Then
                _nextAction = source.NextAction.Value
            End If
        End Sub
    End Class
End Namespace
