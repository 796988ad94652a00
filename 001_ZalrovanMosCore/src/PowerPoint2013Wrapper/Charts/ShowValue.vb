Imports DocumentFormat.OpenXml.Packaging
Imports C = DocumentFormat.OpenXml.Drawing.Charts

Namespace PowerPoint2013Wrapper.Charts
    ''' <summary>
    ''' Exposes whether a data label shows its value.
    ''' </summary>
    Public Class ShowValue
        Inherits Wrapper(Of C.ShowValue)

        Public Sub New(document As PresentationDocument, source As C.ShowValue)
            MyBase.New(document, source)
        End Sub

        Public ReadOnly Property Value As Boolean
            Get
                ' The attribute is read on every call rather than copied at construction.
                ' An omitted val attribute takes the schema default of true.
                Return Me.Source.Val Is Nothing OrElse Me.Source.Val.Value
            End Get
        End Property

    End Class
End Namespace
