
' Wraps a series' category axis data and eagerly wraps its string reference, passing the slide
' down to it.
Namespace PowerPoint2013Wrapper.Charts
	Public Class CategoryAxisData
		Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.Charts.CategoryAxisData)

		Private ReadOnly _slide As Presentation.Slide
		Private ReadOnly _stringReference As StringReference

		Public Sub New(document As PresentationDocument, slide As Presentation.Slide, src As DocumentFormat.OpenXml.Drawing.Charts.CategoryAxisData)
			MyBase.New(document, src)
			_slide = slide

            ' Without a string reference the field stays Nothing; no other kind of category data
            ' is wrapped here.
            If src.StringReference IsNot Nothing Then
                _stringReference = New StringReference(document, slide, src.StringReference)
            End If
        End Sub

        Public ReadOnly Property StringReference As StringReference
            Get
                Return _stringReference
            End Get
        End Property
    End Class
End Namespace
