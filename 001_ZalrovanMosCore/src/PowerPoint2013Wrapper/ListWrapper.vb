' Base for wrappers that are themselves lists: it inherits List(Of U) for the wrapped child items
' and keeps the document and the raw element of type T alongside them.
Imports System.Collections.Generic

Namespace PowerPoint2013Wrapper

    Public MustInherit Class ListWrapper(Of T, U)
        Inherits List(Of U)

        Private ReadOnly _document As PresentationDocument
        Private _source As T

        Sub New(document As PresentationDocument, source As T)
            _document = document
            _source = source
        End Sub

        Public ReadOnly Property Document As PresentationDocument
            Get
                Return _document
            End Get
        End Property

        ''' <summary>
        ''' Only subclasses may replace Source; the document set in the constructor can't change
        ''' afterward.
        ''' </summary>
        Public Property Source As T
            Get
                Return _source
            End Get
            Protected Set(Value As T)
                _source = Value
            End Set
        End Property

    End Class
End Namespace
