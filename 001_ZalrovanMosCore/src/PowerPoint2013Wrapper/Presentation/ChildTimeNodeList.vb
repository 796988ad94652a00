' Wraps a timing child list. The constructor eagerly adds a wrapper for every parallel time node
' child, in document order. Single set, sequence, animate-effect, animate-motion and video
' children are exposed through properties that wrap the first matching child on first access. The
' list items and these properties are independent, so children that are not parallel nodes are
' reachable only through the properties.
Imports DocumentFormat.OpenXml.Presentation

Namespace PowerPoint2013Wrapper.Presentation
	Public Class ChildTimeNodeList
		Inherits ListWrapper(Of DocumentFormat.OpenXml.Presentation.ChildTimeNodeList, ParallelTimeNode)

        Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Presentation.ChildTimeNodeList)
            MyBase.New(document, source)

            ' Only parallel time nodes become list items; other kinds of children are skipped
            ' here.
            For Each timeNode As DocumentFormat.OpenXml.Presentation.ParallelTimeNode In source.Elements(Of DocumentFormat.OpenXml.Presentation.ParallelTimeNode)()
                Me.Add(New ParallelTimeNode(document, timeNode))
            Next
        End Sub

        Public ReadOnly Property SetBehavior As SetBehavior
            Get
                ' Each property tests the source first, so it returns Nothing whenever no matching
                ' child exists at that moment, even if a wrapper was cached earlier. When several
                ' children of one kind exist, only the first is wrapped.
                If Source.Elements(Of DocumentFormat.OpenXml.Presentation.SetBehavior)().Count = 0 Then
                    Return Nothing
                End If

				If _setBehavior Is Nothing Then
					_setBehavior = New SetBehavior(Me.Document, Source.Elements(Of DocumentFormat.OpenXml.Presentation.SetBehavior)().FirstOrDefault)
				End If

				Return _setBehavior
			End Get
        End Property
        ''' <summary>
        ''' This cache is set once and never reset, so a replaced source child keeps returning the
        ''' first wrapper.
        ''' </summary>
        Private _setBehavior As SetBehavior

        Public ReadOnly Property SequenceTimeNode As SequenceTimeNode
            Get
                If Source.Elements(Of DocumentFormat.OpenXml.Presentation.SequenceTimeNode)().Count = 0 Then
                    Return Nothing
                End If

				If _sequenceTimeNode Is Nothing Then
					_sequenceTimeNode = New SequenceTimeNode(Me.Document, Source.Elements(Of DocumentFormat.OpenXml.Presentation.SequenceTimeNode)().FirstOrDefault)
				End If

				Return _sequenceTimeNode
			End Get
        End Property

		Private _sequenceTimeNode As SequenceTimeNode

        Public ReadOnly Property AnimateEffect As AnimateEffect
            Get
                If Source.Elements(Of DocumentFormat.OpenXml.Presentation.AnimateEffect)().Count = 0 Then
                    Return Nothing
                End If

				If _animateEffect Is Nothing Then
					_animateEffect = New AnimateEffect(Me.Document, Source.Elements(Of DocumentFormat.OpenXml.Presentation.AnimateEffect)().FirstOrDefault)
				End If

				Return _animateEffect
			End Get
        End Property
        Private _animateEffect As AnimateEffect

        Public ReadOnly Property AnimateMotion As AnimateMotion
            Get
                ' GetFirstChild finds the same element as Elements(...).FirstOrDefault, but
                ' without counting every match as the other properties do.
                If Source.GetFirstChild(Of DocumentFormat.OpenXml.Presentation.AnimateMotion)() Is Nothing Then
                    Return Nothing
                End If

				If _animateMotion Is Nothing Then
					_animateMotion = New AnimateMotion(Me.Document, Source.GetFirstChild(Of DocumentFormat.OpenXml.Presentation.AnimateMotion)())
				End If

				Return _animateMotion
			End Get
        End Property
        Private _animateMotion As AnimateMotion

        Public ReadOnly Property Video As Video
            Get
                If Source.Elements(Of DocumentFormat.OpenXml.Presentation.Video)().Count = 0 Then
                    Return Nothing
                End If

				If _video Is Nothing Then
					_video = New Video(Me.Document, Source.Elements(Of DocumentFormat.OpenXml.Presentation.Video)().FirstOrDefault)
				End If

				Return _video
			End Get
        End Property
        ''' <summary>
        ''' Like the other caches, this one is filled on the first read that finds a video child and
        ''' is reused on every later read.
        ''' </summary>
        Private _video As Video

    End Class
End Namespace
