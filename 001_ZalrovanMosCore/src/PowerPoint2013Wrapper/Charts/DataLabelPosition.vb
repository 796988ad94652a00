
' Wraps a data label position element and exposes its position enumeration value.
Namespace PowerPoint2013Wrapper.Charts
	Public Class DataLabelPosition
		Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.Charts.DataLabelPosition)

		Public Sub New(document As PresentationDocument, src As DocumentFormat.OpenXml.Drawing.Charts.DataLabelPosition)
			MyBase.New(document, src)
		End Sub

        Public ReadOnly Property Value As DocumentFormat.OpenXml.Drawing.Charts.DataLabelPositionValues
            Get
                ' Reads Val without a null check, so the element must carry a val attribute.
                Return Source.Val.Value
            End Get
        End Property
	End Class
End Namespace
