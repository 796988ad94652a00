' Wraps the PowerPoint 2010 laser color element and exposes its RGB hex color child as a DrawingML
' RgbColorModelHex wrapper, created on first read and cached.
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Office2010.PowerPoint

Namespace PowerPoint2013Wrapper.P14
    Public Class LaserColor
        Inherits Wrapper(Of DocumentFormat.OpenXml.Office2010.PowerPoint.LaserColor)

        Private _rgbColorModelHex As Drawing.RgbColorModelHex

        Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Office2010.PowerPoint.LaserColor)
            MyBase.New(document, source)
        End Sub

        ''' <summary>
        ''' RGB色値(16進)
        ''' </summary>
        Public ReadOnly Property RgbColorModelHex As Drawing.RgbColorModelHex
            Get
                ' Rechecked on each read, so the property returns Nothing when the color child is
                ' missing, while a replaced child still returns the wrapper of the old one.
                If Source.RgbColorModelHex Is Nothing Then
                    Return Nothing
                End If
                If _rgbColorModelHex Is Nothing Then
                    _rgbColorModelHex = New Drawing.RgbColorModelHex(Document, Source.RgbColorModelHex)
                End If
                Return _rgbColorModelHex
            End Get
        End Property

    End Class
End Namespace
