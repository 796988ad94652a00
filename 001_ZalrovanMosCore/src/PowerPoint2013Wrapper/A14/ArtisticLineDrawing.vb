
' Exposes the pencil-size and transparency attributes of an Office 2010 artistic line-drawing
' image effect as read-only integers.
Namespace PowerPoint2013Wrapper.A14
	Public Class ArtisticLineDrawing
		Inherits Wrapper(Of DocumentFormat.OpenXml.Office2010.Drawing.ArtisticLineDrawing)

        Public Sub New(document As PresentationDocument, src As DocumentFormat.OpenXml.Office2010.Drawing.ArtisticLineDrawing)
            MyBase.New(document, src)
        End Sub

        ''' <summary>
        ''' A missing attribute returns Nothing, which Visual Basic turns into 0 for an Integer, so
        ''' a missing value and an explicit zero read the same.
        ''' </summary>
        Public ReadOnly Property PencilSize As Integer
            Get
                If Source.PencilSize Is Nothing Then Return Nothing
                Return Source.PencilSize.Value
            End Get
        End Property

        Public ReadOnly Property Transparancy As Integer
            Get
                If Source.Transparancy Is Nothing Then Return Nothing
                Return Source.Transparancy.Value
            End Get
        End Property
    End Class
End Namespace
