
Namespace PowerPoint2013Wrapper.Charts
	Public Class LegendPosition
        Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.Charts.LegendPosition)

        Public Sub New (document As PresentationDocument, src As DocumentFormat.OpenXml.Drawing.Charts.LegendPosition)
            MyBase.New (document, src)
        End Sub

        ''' <summary>
        ''' A position element without a val attribute is reported as Right, the schema default.
        ''' </summary>
        Public ReadOnly Property Value As DocumentFormat.OpenXml.Drawing.Charts.LegendPositionValues
            Get
                If Source.Val Is Nothing Then return DocumentFormat.OpenXml.Drawing.Charts.LegendPositionValues.Right
                Return Source.Val.Value
            End Get
        End Property
    End Class
End Namespace
