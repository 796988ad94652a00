
' Wraps an Office 2010 image-effect element and hands out wrappers for its brightness-contrast and
' artistic line-drawing children; each child wrapper is created on first access and reused
' afterwards.
Namespace PowerPoint2013Wrapper.A14
	Public Class ImageEffect
		Inherits Wrapper(Of DocumentFormat.OpenXml.Office2010.Drawing.ImageEffect)

		Public Sub New(document As PresentationDocument, src As DocumentFormat.OpenXml.Office2010.Drawing.ImageEffect)
			MyBase.New(document, src)
		End Sub

        ''' <summary>
        ''' Holds the wrapper from the first read that finds the child. It stays Nothing while the
        ''' source has no such child, so a child added later is still picked up.
        ''' </summary>
        Private _brightnessContrast As BrightnessContrast
        Public ReadOnly Property BrightnessContrast As BrightnessContrast
            Get
                If Source.BrightnessContrast Is Nothing Then Return Nothing
                If _brightnessContrast Is Nothing Then _brightnessContrast = New BrightnessContrast(Document, Source.BrightnessContrast)
                Return _brightnessContrast
            End Get
        End Property

        Private _artisticLineDrawing As ArtisticLineDrawing
        Public ReadOnly Property ArtisticLineDrawing As ArtisticLineDrawing
            Get
                If Source.ArtisticLineDrawing Is Nothing Then Return Nothing
                If _artisticLineDrawing Is Nothing Then _artisticLineDrawing = New ArtisticLineDrawing(Document, Source.ArtisticLineDrawing)
                Return _artisticLineDrawing
            End Get
        End Property
    End Class
End Namespace
