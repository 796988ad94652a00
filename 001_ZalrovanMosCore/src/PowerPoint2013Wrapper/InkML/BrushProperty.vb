' Exposes the name, value and units attributes of an InkML brushProperty element as strings,
' reading them from the element on each access rather than caching them.
Namespace PowerPoint2013Wrapper.InkML
    Public Class BrushProperty
        Inherits Wrapper(Of DocumentFormat.OpenXml.InkML.BrushProperty)

        Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.InkML.BrushProperty)
            MyBase.New(document, source)
        End Sub

        ''' <summary>
        ''' 筆特性の名前を格納します。
        ''' </summary>
        Public ReadOnly Property Name As String
            Get
                ' Each getter returns Nothing for an absent attribute instead of an empty string,
                ' so callers must check for Nothing before comparing; for example, Units is
                ' Nothing when a property carries no units attribute.
                If Source.Name Is Nothing Then
                    Return Nothing
                End If
                Return Source.Name.Value
            End Get
        End Property

        ''' <summary>
        ''' 筆特性の値を格納します。
        ''' </summary>
        Public ReadOnly Property Value As String
            Get
                If Source.Value Is Nothing Then
                    Return Nothing
                End If
                Return Source.Value.Value
            End Get
        End Property

        ''' <summary>
        ''' 筆の特性の単位を格納します。
        ''' </summary>
        Public ReadOnly Property Units As String
            Get
                If Source.Units Is Nothing Then
                    Return Nothing
                End If
                Return Source.Units.Value
            End Get
        End Property


    End Class
End Namespace
