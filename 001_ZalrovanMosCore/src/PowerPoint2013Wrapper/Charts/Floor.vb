
' Wraps a chart floor element and exposes its thickness as a wrapper built on first read and
' reused afterwards; it is Nothing when the floor has no thickness child.
Namespace PowerPoint2013Wrapper.Charts
	Public Class Floor
		Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.Charts.Floor)

		Public Sub New(document As PresentationDocument, src As DocumentFormat.OpenXml.Drawing.Charts.Floor)
            MyBase.New(document, src)
        End Sub

        Private _thickness as Thickness
        Public ReadOnly Property Thickness As Thickness
            Get
                If Source.Thickness Is Nothing Then Return Nothing
                If _thickness Is Nothing Then _thickness = New Thickness(Document, Source.Thickness)
                Return _thickness
            End Get
        End Property
    End Class
End Namespace
