' Wraps the property set of a diagram point. Six string attributes and the layout variables
' wrapper are copied once in the constructor. PresentationName and WidthScale are read from the
' XML on every call, so only those two follow later edits. The strings also differ when absent:
' the copied ids return Nothing, while PresentationName returns an empty string, so callers must
' check for both forms.
Imports DocumentFormat.OpenXml.Packaging
Imports D = DocumentFormat.OpenXml.Drawing.Diagrams

Namespace PowerPoint2013Wrapper.Diagram
    Public Class PropertySet
        Inherits Wrapper(Of D.PropertySet)

        ''' <summary>
        ''' Each of these six string fields stays Nothing when its attribute is absent, since only
        ''' present attributes are copied.
        ''' </summary>
        Private ReadOnly _layoutTypeId As String
        Private ReadOnly _layoutCategoryId As String
        Private ReadOnly _quickStyleTypeId As String
        Private ReadOnly _quickStyleCategoryId As String
        Private ReadOnly _colorType As String
        Private ReadOnly _colorCategoryId As String
        Private ReadOnly _presentationLayoutVariables As PresentationLayoutVariables

        Public Sub New(document As PresentationDocument, source As D.PropertySet)
            MyBase.New(document, source)

            If source.LayoutTypeId IsNot Nothing Then
                _layoutTypeId = source.LayoutTypeId.Value
            End If
            If source.LayoutCategoryId IsNot Nothing Then
                _layoutCategoryId = source.LayoutCategoryId.Value
            End If
            If source.QuickStyleTypeId IsNot Nothing Then
                _quickStyleTypeId = source.QuickStyleTypeId.Value
            End If
            If source.QuickStyleCategoryId IsNot Nothing Then
                _quickStyleCategoryId = source.QuickStyleCategoryId.Value
            End If
            If source.ColorType IsNot Nothing Then
                _colorType = source.ColorType.Value
            End If
            If source.ColorCategoryId IsNot Nothing Then
                _colorCategoryId = source.ColorCategoryId.Value
            End If
            ' The layout variables wrapper is built only if the child exists; otherwise the
            ' property stays Nothing.
            If source.PresentationLayoutVariables IsNot Nothing Then
                _presentationLayoutVariables = New PresentationLayoutVariables(document, source.PresentationLayoutVariables)
            End If

        End Sub

        Public ReadOnly Property LayoutTypeId As String
            Get
                Return _layoutTypeId
            End Get
        End Property

        Public ReadOnly Property LayoutCategoryId As String
            Get
                Return _layoutCategoryId
            End Get
        End Property

        Public ReadOnly Property QuickStyleTypeId As String
            Get
                Return _quickStyleTypeId
            End Get
        End Property

        Public ReadOnly Property QuickStyleCategoryId As String
            Get
                Return _quickStyleCategoryId
            End Get
        End Property

        Public ReadOnly Property ColorType As String
            Get
                Return _colorType
            End Get
        End Property

        Public ReadOnly Property ColorCategoryId As String
            Get
                Return _colorCategoryId
            End Get
        End Property

        Public ReadOnly Property PresentationLayoutVariables As PresentationLayoutVariables
            Get
                Return _presentationLayoutVariables
            End Get
        End Property


        Public ReadOnly Property PresentationName As String
            Get
                ' Read live; an absent name gives an empty string, unlike the copied id fields
                ' above.
                If Source.PresentationName Is Nothing Then
                    Return String.Empty
                Else
                    Return Source.PresentationName.Value
                End If
            End Get
        End Property

        Public ReadOnly Property WidthScale As Integer
            Get
                ' An absent scale returns Nothing, which becomes 0 for Integer. For example, a
                ' property set that omits the width scale and one that sets it to 0 both read 0
                ' here.
                If Source.WidthScale Is Nothing Then
                    Return Nothing
                Else
                    Return Source.WidthScale.Value
                End If
            End Get
        End Property

    End Class
End Namespace
