' Wraps the root elements of the Office 2013 chart style and color style and exposes each one's
' numeric id. Both constructors take a slide argument but keep only the document and source.
Imports System

Namespace PowerPoint2013Wrapper.Charts
	Public Class ChartStyle
		Inherits Wrapper(Of DocumentFormat.OpenXml.Office2013.Drawing.ChartStyle.ChartStyle)

		Public Sub New(document As PresentationDocument, slide As Presentation.Slide, src As DocumentFormat.OpenXml.Office2013.Drawing.ChartStyle.ChartStyle)
			MyBase.New(document, src)
		End Sub

        Public ReadOnly Property Id() As UInteger
            Get
                ' A missing id value is reported as 0, so an absent id reads the same as one
                ' explicitly set to 0.
                If (Source.Id.HasValue = False) Then
                    Return 0
                Else
                    return Source.Id.Value
                End If
            End Get
        End Property
    End Class
End Namespace

Namespace PowerPoint2013Wrapper.Charts
	Public Class ColorStyle
		Inherits Wrapper(Of DocumentFormat.OpenXml.Office2013.Drawing.ChartStyle.ColorStyle)

		Public Sub New(document As PresentationDocument, slide As Presentation.Slide, src As DocumentFormat.OpenXml.Office2013.Drawing.ChartStyle.ColorStyle)
			MyBase.New(document, src)
		End Sub

        Public ReadOnly Property Id() As UInteger
            Get
                ' Same rule as ChartStyle.Id: no value gives 0.
                If (Source.Id.HasValue = False) Then
                    Return 0
                Else
                    return Source.Id.Value
                End If
            End Get
        End Property
    End Class
End Namespace
