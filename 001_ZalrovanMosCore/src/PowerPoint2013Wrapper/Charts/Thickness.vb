' Reads a thickness attribute from the chart XML as a byte each time it is requested.
Imports DocumentFormat.OpenXml.Packaging
Imports C = DocumentFormat.OpenXml.Drawing.Charts

Namespace PowerPoint2013Wrapper.Charts
    Public Class Thickness
        Inherits Wrapper(Of C.Thickness)

        Public Sub New(document As PresentationDocument, source As C.Thickness)
            MyBase.New(document, source)

        End Sub

        Public ReadOnly Property Val As Byte
            Get
                ' An absent attribute returns Nothing, which becomes 0 for Byte, so absent and
                ' zero read the same.
                If Me.Source.Val Is Nothing Then
                    Return Nothing
                Else
                    Return CByte(Me.Source.Val)
                End If
            End Get
        End Property
    End Class

End Namespace
