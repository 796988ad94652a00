' Wraps one gradient stop and copies its scheme color wrapper and position once at construction,
' so later reads never touch the XML again.
Namespace PowerPoint2013Wrapper.Drawing

    Public Class GradientStop
        Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.GradientStop)

        Private ReadOnly _schemeColor As SchemeColor
        Private ReadOnly _position As Integer

        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Drawing.GradientStop)
            MyBase.New(document, source)

            If source.SchemeColor IsNot Nothing Then _schemeColor = New SchemeColor(document, source.SchemeColor)
            ' An absent position leaves the field at its default 0, the same as an explicit zero.
            ' The value is the raw attribute, unscaled.
            If source.Position IsNot Nothing Then _position = source.Position.Value
        End Sub

        Public ReadOnly Property SchemeColor As SchemeColor
            Get
                Return _schemeColor
            End Get
        End Property

        Public ReadOnly Property Position As Integer
            Get
                Return _position
            End Get
        End Property
    End Class

End Namespace
