' Wraps an image part and, in the constructor, fetches the part's non-public PackagePart property
' through reflection, so callers can reach the underlying ZIP package part. The lookup happens
' once; the result is stored and returned unchanged.
Imports DocumentFormat.OpenXml.Packaging
Imports Zalrovan.Mos.Core.PowerPoint2013Wrapper.Presentation
Imports System.IO.Packaging
Imports System.Reflection

Namespace PowerPoint2013Wrapper.OpenXml.Packaging
    Public Class ImagePart
        Inherits Wrapper(Of DocumentFormat.OpenXml.Packaging.ImagePart)

        Private ReadOnly _packagePart As ZipPackagePart

        Sub New(document As PresentationDocument, slide As Slide, source As DocumentFormat.OpenXml.Packaging.ImagePart)
            MyBase.New(document, source)

            ' _packagePart
            ' OpenXmlPartのコードを参考にinternalなので直接アクセスすることにしました。
            ' https://github.com/OfficeDev/Open-XML-SDK/blob/master/DocumentFormat.OpenXml/Packaging/OpenXmlPart.cs
            Dim propertyInfo = source.[GetType]().GetProperty("PackagePart", BindingFlags.Instance Or BindingFlags.NonPublic)
            ' GetProperty returns Nothing if the SDK type has no such non-public instance
            ' property, and PackagePart then stays Nothing.
            If propertyInfo IsNot Nothing Then
                Dim obj = propertyInfo.GetValue(source)
                ' A value of any other package part type is ignored as well, leaving PackagePart
                ' as Nothing rather than failing the cast.
                If obj IsNot Nothing AndAlso TypeOf obj Is ZipPackagePart Then
                    _packagePart = CType(obj, ZipPackagePart)
                End If
            End If

        End Sub

        ''' <summary>
        ''' パッケージに含まれるConcreteおよびMaterializedパーツ
        ''' </summary>
        Public ReadOnly Property PackagePart As ZipPackagePart
            Get
                Return _packagePart
            End Get
        End Property

    End Class
End Namespace
