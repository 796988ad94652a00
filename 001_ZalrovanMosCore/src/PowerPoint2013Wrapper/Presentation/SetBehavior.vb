Namespace PowerPoint2013Wrapper.Presentation
    Public Class SetBehavior
        Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.SetBehavior)

        ''' <summary>
        ''' Caches the child wrapper. Nothing clears it, so once set, every later read returns this
        ''' same instance while a child exists, even if the underlying element has been swapped.
        ''' </summary>
        Private _commonBehavior As CommonBehavior
        Public ReadOnly Property CommonBehavior As CommonBehavior
            Get
                ' A missing child yields Nothing on every call. Otherwise the wrapper is created
                ' once and reused.
                If Source.CommonBehavior Is Nothing Then Return Nothing
                If _commonBehavior Is Nothing Then
                    ' The child wrapper gets the same document this one holds, so parent and child
                    ' share one PresentationDocument.
                    _commonBehavior = New CommonBehavior(Document, Source.CommonBehavior)
                End If
                Return _commonBehavior
            End Get
        End Property

        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Presentation.SetBehavior)
            MyBase.New(document, source)
        End Sub
    End Class
End Namespace
