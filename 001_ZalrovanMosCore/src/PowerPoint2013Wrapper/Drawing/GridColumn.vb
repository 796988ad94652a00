' Wraps one table grid column and reports its width straight from the XML on each read.
Namespace PowerPoint2013Wrapper.Drawing

    Public Class GridColumn
        Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.GridColumn)

        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Drawing.GridColumn)
            MyBase.New(document, source)
        End Sub

        Public ReadOnly Property Width As Long
            Get
                ' Nothing converts to 0 for a Long, so a missing width reads as zero.
                If Source.Width Is Nothing Then Return Nothing

                Return Source.Width.Value
            End Get
        End Property
    End Class

End Namespace
