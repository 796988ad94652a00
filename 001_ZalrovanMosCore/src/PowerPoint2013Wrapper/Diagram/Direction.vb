Imports DocumentFormat.OpenXml.Packaging
Imports OpenXml = DocumentFormat.OpenXml.Drawing.Diagrams

Namespace PowerPoint2013Wrapper.Diagram
    ''' <summary>
    ''' Wraps a diagram direction setting.
    ''' </summary>
    Public Class Direction
        Inherits Wrapper(Of OpenXml.Direction)

        ''' <summary>
        ''' Normal is used when the Val attribute is absent, so a missing value and an explicit
        ''' Normal read the same.
        ''' </summary>
        Private ReadOnly _val As OpenXml.DirectionValues = OpenXml.DirectionValues.Normal

        Public Sub New(document As PresentationDocument, source As OpenXml.Direction)

            MyBase.New(document, source)
            If source.Val IsNot Nothing Then _val = source.Val.Value
        End Sub

        Public ReadOnly Property Val As OpenXml.DirectionValues
            Get
                Return _val
            End Get
        End Property
    End Class
End Namespace
