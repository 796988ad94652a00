' Wraps a hue modulation color transform and snapshots its value at construction.
Namespace PowerPoint2013Wrapper.Drawing

    Public Class HueModulation
        Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.HueModulation)

        Private ReadOnly _value As Int32

        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Drawing.HueModulation)
            MyBase.New(document, source)
            ' Read once here. An absent value leaves 0, and later changes to the XML are not seen.
            If source.Val IsNot Nothing Then _value = source.Val.Value
        End Sub

        Public ReadOnly Property Value As Integer
            Get
                Return _value
            End Get
        End Property
    End Class

End Namespace
