' Wraps the custom document properties of a presentation. The list wrapper's constructor builds
' one CustomDocumentProperty wrapper for each child property element, so the list follows the
' order of the source. Each property wrapper gives its name and a boolean value that is only
' wrapped when someone first asks for it.
Imports Zalrovan.Mos.Core.PowerPoint2013Wrapper.VariantTypes

Namespace PowerPoint2013Wrapper.CustomProperties

    Public Class CustomDocumentProperty
        Inherits Wrapper(Of DocumentFormat.OpenXml.CustomProperties.CustomDocumentProperty)

        Public Sub New(ByVal document As PresentationDocument, ByVal source As DocumentFormat.OpenXml.CustomProperties.CustomDocumentProperty)
            MyBase.New(document, source)
        End Sub

        Public ReadOnly Property Name() As String
            Get
                ' A property element can lack the name attribute. In that case Nothing is returned
                ' instead of reading Value from a null attribute.
                If Source.Name Is Nothing Then
                    Return Nothing
                Else
                    Return Source.Name.Value
                End If
            End Get
        End Property

        Private _vtBool As VTBool
        Public ReadOnly Property VTBool() As VTBool
            Get
                ' Nothing means the property holds no boolean value.
                If Source.VTBool Is Nothing Then
                    Return Nothing
                Else
                    ' The wrapper is built once and cached, so callers get the same VTBool
                    ' instance every time. The cache is not cleared if the source element changes
                    ' later.
                    If _vtBool Is Nothing Then
                        _vtBool = New VTBool(Document, Source.VTBool)
                    End If
                    Return _vtBool
                End If
            End Get
        End Property
    End Class

    Public Class Properties
        Inherits ListWrapper(Of DocumentFormat.OpenXml.CustomProperties.Properties, CustomDocumentProperty)

        Public Sub New(ByVal document As PresentationDocument, ByVal source As DocumentFormat.OpenXml.CustomProperties.Properties)
            MyBase.New(document, source)
            ' Only direct CustomDocumentProperty children are wrapped. Each is added through
            ' MyBase.Add in document order.
            For Each prop In source.Elements(Of DocumentFormat.OpenXml.CustomProperties.CustomDocumentProperty)()
                MyBase.Add(New CustomDocumentProperty(document, prop))
            Next
        End Sub
    End Class

End Namespace
