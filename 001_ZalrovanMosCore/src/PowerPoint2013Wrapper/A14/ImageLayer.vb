' Wraps an Office 2010 image layer and gives access to the first image-effect child it contains,
' wrapped and cached on first read.
Imports System.Linq

Namespace PowerPoint2013Wrapper.A14
	Public Class ImageLayer
		Inherits Wrapper(Of DocumentFormat.OpenXml.Office2010.Drawing.ImageLayer)

		Public Sub New(document As PresentationDocument, src As DocumentFormat.OpenXml.Office2010.Drawing.ImageLayer)
			MyBase.New(document, src)
		End Sub

        Private _imageEffect As ImageEffect
        Public ReadOnly Property ImageEffect As ImageEffect
            Get
                ' Only the first of possibly several direct image-effect children is wrapped; with
                ' none, Nothing is returned and nothing is cached.
                If Source.Elements(Of DocumentFormat.OpenXml.Office2010.Drawing.ImageEffect)().Count() = 0 Then Return Nothing
                If _imageEffect Is Nothing Then _imageEffect = New ImageEffect(Document, Source.Elements(Of DocumentFormat.OpenXml.Office2010.Drawing.ImageEffect)().FirstOrDefault())
                Return _imageEffect
            End Get
        End Property
    End Class
End Namespace
