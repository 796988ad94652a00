' Wraps an a:tint color modifier and copies its val attribute into a field once, at construction,
' so later changes to the element aren't seen.
Namespace PowerPoint2013Wrapper.Drawing
    Public Class Tint
        Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.Tint)

        Private ReadOnly _value As Integer

        Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Drawing.Tint)
            MyBase.New(document, source)

            ' Without a val attribute, _value keeps the Integer default of 0.
            If source.Val IsNot Nothing Then
                _value = source.Val.Value
            End If

        End Sub

        ''' <summary>
        ''' 値 (0～100000)
        ''' </summary>
        Public ReadOnly Property Value As Integer
            Get
                Return _value
            End Get
        End Property

    End Class

End Namespace
