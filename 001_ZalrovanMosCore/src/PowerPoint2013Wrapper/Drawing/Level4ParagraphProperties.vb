' Wraps the level-four paragraph properties and captures wrappers for its bullet font and
' character bullet at construction, leaving each Nothing when absent.
Namespace PowerPoint2013Wrapper.Drawing

    Public Class Level4ParagraphProperties
        Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.Level4ParagraphProperties)

        Private ReadOnly _bulletFont As BulletFont
        Private ReadOnly _characterBullet As CharacterBullet

        Public Sub New(ByVal document As PresentationDocument, ByVal source As DocumentFormat.OpenXml.Drawing.Level4ParagraphProperties)
            MyBase.New(document, source)

            ' Only the first BulletFont child is wrapped and later duplicates are ignored. The
            ' wrapper is never rebuilt after construction.
            If 0 < source.Elements(Of DocumentFormat.OpenXml.Drawing.BulletFont)().Count() Then
                _bulletFont = New BulletFont(document, source.Elements(Of DocumentFormat.OpenXml.Drawing.BulletFont)().FirstOrDefault())
            End If

            ' Likewise only the first CharacterBullet child is used. The count check keeps the
            ' field Nothing when there is none.
            If 0 < source.Elements(Of DocumentFormat.OpenXml.Drawing.CharacterBullet)().Count() Then
                _characterBullet = New CharacterBullet(document, source.Elements(Of DocumentFormat.OpenXml.Drawing.CharacterBullet)().FirstOrDefault())
            End If
        End Sub

        Public ReadOnly Property BulletFont As BulletFont
            Get
                Return _bulletFont
            End Get
        End Property

        Public ReadOnly Property CharacterBullet As CharacterBullet
            Get
                Return _characterBullet
            End Get
        End Property

    End Class

End Namespace
