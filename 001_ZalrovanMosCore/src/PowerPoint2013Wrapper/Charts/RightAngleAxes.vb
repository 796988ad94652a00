' Reads the right-angle-axes flag of a 3-D view straight from the XML on each access.
Imports DocumentFormat.OpenXml.Packaging
Imports C = DocumentFormat.OpenXml.Drawing.Charts

Namespace PowerPoint2013Wrapper.Charts
    Public Class RightAngleAxes
        Inherits Wrapper(Of C.RightAngleAxes)

        Public Sub New(document As PresentationDocument, source As C.RightAngleAxes)
            MyBase.New(document, source)
        End Sub

        Public ReadOnly Property Val As Boolean
            Get
                ' When the attribute is absent, Nothing converts to False for this Boolean
                ' property.
                If Me.Source.Val Is Nothing Then
                    Return Nothing
                Else
                    Return Me.Source.Val.Value
                End If
            End Get
        End Property
    End Class

End Namespace
