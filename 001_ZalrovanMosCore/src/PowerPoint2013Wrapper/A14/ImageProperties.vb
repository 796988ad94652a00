
' Wraps Office 2010 image properties and exposes their image layer through a wrapper built on
' first access and cached, returning Nothing when the source has no layer.
Namespace PowerPoint2013Wrapper.A14
	Public Class ImageProperties
		Inherits Wrapper(Of DocumentFormat.OpenXml.Office2010.Drawing.ImageProperties)

		Public Sub New(document As PresentationDocument, src As DocumentFormat.OpenXml.Office2010.Drawing.ImageProperties)
			MyBase.New(document, src)
		End Sub

        Private _imageLayer As ImageLayer
        Public ReadOnly Property ImageLayer As ImageLayer
            Get
                If Source.ImageLayer Is Nothing Then Return Nothing
                If _imageLayer Is Nothing Then _imageLayer = New ImageLayer(Document, Source.ImageLayer)
                Return _imageLayer
            End Get
        End Property
    End Class
End Namespace
