
' Wraps a data labels element and exposes its show-value and label-position children as wrappers
' that are created on first read and cached.
Namespace PowerPoint2013Wrapper.Charts
	Public Class DataLabels
		Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.Charts.DataLabels)
		Public Sub New(document As PresentationDocument, src As DocumentFormat.OpenXml.Drawing.Charts.DataLabels)
			MyBase.New(document, src)
		End Sub

        Private _showValue as ShowValue
        Public ReadOnly Property ShowValue As ShowValue
            Get
                ' Only the first ShowValue child is used; with none, Nothing is returned and
                ' nothing is cached.
                If Source.GetFirstChild(Of DocumentFormat.OpenXml.Drawing.Charts.ShowValue)() Is Nothing Then Return Nothing
                If _showValue Is Nothing Then _showValue = New ShowValue(Document, Source.GetFirstChild(Of DocumentFormat.OpenXml.Drawing.Charts.ShowValue)())
                Return _showValue
            End Get
        End Property

        Private _dataLabelPosition as DataLabelPosition

        Public ReadOnly Property DataLabelPosition As DataLabelPosition
            Get
                ' Unlike ShowValue, the cache is checked first, so once built this wrapper is
                ' returned even if the source later loses the child.
                If _dataLabelPosition IsNot Nothing Then Return _dataLabelPosition
                If Source.GetFirstChild(Of DocumentFormat.OpenXml.Drawing.Charts.DataLabelPosition)() IsNot Nothing Then _dataLabelPosition = New DataLabelPosition(Document, Source.GetFirstChild(Of DocumentFormat.OpenXml.Drawing.Charts.DataLabelPosition)())
                Return _dataLabelPosition
            End Get
        End Property
	End Class
End Namespace
