
' Wraps a line series marker and eagerly wraps its symbol child; without one, Symbol returns
' Nothing.
Namespace PowerPoint2013Wrapper.Charts
	Public Class Marker
		Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.Charts.Marker)
		''' <summary>
		''' Set once in the constructor, so later symbol changes in the XML are not seen.
		''' </summary>
		Private ReadOnly _symbol As Symbol

        Public Sub New(document As PresentationDocument, src As DocumentFormat.OpenXml.Drawing.Charts.Marker)
            MyBase.New(document, src)
            If src.Symbol IsNot Nothing Then
                _symbol = New Symbol(document, src.Symbol)
            End If
        End Sub

        Public ReadOnly Property Symbol As Symbol
            Get
                Return _symbol
            End Get
        End Property
    End Class
End Namespace
