' Reads the marker style of a chart marker symbol straight from the XML on each access.
Imports DocumentFormat.OpenXml.Packaging
Imports C = DocumentFormat.OpenXml.Drawing.Charts

Namespace PowerPoint2013Wrapper.Charts
    Public Class Symbol
        Inherits Wrapper(Of C.Symbol)

        Private ReadOnly _symbol As Symbol

        Public Sub New(document As PresentationDocument, source As C.Symbol)
            MyBase.New(document, source)

        End Sub

        Public ReadOnly Property Val As C.MarkerStyleValues
            Get
                ' An absent attribute returns Nothing, which becomes the default value of
                ' MarkerStyleValues rather than a null reference.
                If Me.Source.Val Is Nothing Then
                    Return Nothing
                Else
                    Return Me.Source.Val.Value
                End If
            End Get
        End Property
    End Class

End Namespace
