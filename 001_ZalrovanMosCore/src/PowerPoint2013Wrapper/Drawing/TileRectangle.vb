' Reads the four edge attributes of a DrawingML a:tileRect element as plain integers, treating any
' absent attribute as 0 and reading the element afresh on every access.
Namespace PowerPoint2013Wrapper.Drawing

    Public Class TileRectangle
        Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.TileRectangle)

        Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Drawing.TileRectangle)
            MyBase.New(document, source)
        End Sub

        ''' <summary>
        ''' 矩形の左端
        ''' </summary>
        Public ReadOnly Property Left As Integer
            Get
                ' An absent l attribute and an explicit l="0" both yield 0, so callers can't tell
                ' them apart; present values are returned unscaled, e.g. -25000 stays -25000.
                If Source.Left Is Nothing Then
                    Return 0
                Else
                    Return Source.Left.Value
                End If

            End Get
        End Property

        ''' <summary>
        ''' 矩形の上辺
        ''' </summary>
        Public ReadOnly Property Top As Integer
            Get
                ' Same rule as Left: an absent t attribute reads as 0.
                If Source.Top Is Nothing Then
                    Return 0
                Else
                    Return Source.Top.Value
                End If
            End Get
        End Property

        ''' <summary>
        ''' 矩形の下辺
        ''' </summary>
        Public ReadOnly Property Bottom As Integer
            Get
                ' An absent b attribute reads as 0.
                If Source.Bottom Is Nothing Then
                    Return 0
                Else
                    Return Source.Bottom.Value
                End If
            End Get
        End Property

        ''' <summary>
        ''' 矩形の右辺
        ''' </summary>
        Public ReadOnly Property Right As Integer
            Get
                ' An absent r attribute reads as 0.
                If Source.Right Is Nothing Then
                    Return 0
                Else
                    Return Source.Right.Value
                End If
            End Get
        End Property
    End Class
End Namespace
