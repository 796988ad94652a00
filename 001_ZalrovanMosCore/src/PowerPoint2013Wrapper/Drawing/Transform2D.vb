' Wraps an a:xfrm element and exposes its offset and extents children through wrappers created on
' first access and cached per instance. Each getter checks the raw child before the cache, so a
' removed child reads as Nothing, while a replaced one still returns the wrapper of the old
' element.
Imports DocumentFormat.OpenXml
Imports Zalrovan.Mos.Core.PowerPoint2013Wrapper

Namespace PowerPoint2013Wrapper.Drawing

    Public Class Transform2D
        Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.Transform2D)

        ''' <summary>
        ''' Both caches start empty and are filled only by the matching property getter.
        ''' </summary>
        Private _offset As Offset
        Private _extents As Extents

        Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Drawing.Transform2D)
            MyBase.New(document, source)
        End Sub


        ''' <summary>
        ''' <a:off>
        ''' </summary>
        Public ReadOnly Property Offset As Offset
            Get
                If Source.Offset Is Nothing Then
                    Return Nothing
                End If
                If _offset Is Nothing Then
                    _offset = New Offset(Document, Source.Offset)
                End If
                Return _offset
            End Get
        End Property

        ''' <summary>
        ''' <a:ext>
        ''' </summary>
        Public ReadOnly Property Extents As Extents
            Get
                If Source.Extents Is Nothing Then
                    Return Nothing
                End If
                If _extents Is Nothing Then
                    _extents = New Extents(Document, Source.Extents)
                End If
                Return _extents
            End Get
        End Property

    End Class
End Namespace
