' Wraps two PowerPoint 2010 transition elements, flip and gallery; each exposes its direction
' attribute, read straight from the element on every access.
Namespace PowerPoint2013Wrapper.P14

    Public Class FlipTransition
        Inherits Wrapper(Of DocumentFormat.OpenXml.Office2010.PowerPoint.FlipTransition)

        Public Sub New(ByVal document As PresentationDocument, ByVal source As DocumentFormat.OpenXml.Office2010.PowerPoint.FlipTransition)
            MyBase.New(document, source)
        End Sub

        Public ReadOnly Property Direction As DocumentFormat.OpenXml.Office2010.PowerPoint.TransitionLeftRightDirectionTypeValues
            Get
                ' When the attribute is absent, Nothing converts to the default value of the
                ' direction type, so a missing direction can't be told apart from one holding that
                ' default.
                If Source.Direction Is Nothing Then
                    Return Nothing
                End If
                Return Source.Direction.Value
            End Get
        End Property
    End Class

    Public Class GalleryTransition
        Inherits Wrapper(Of DocumentFormat.OpenXml.Office2010.PowerPoint.GalleryTransition)

        Public Sub New(ByVal document As PresentationDocument, ByVal source As DocumentFormat.OpenXml.Office2010.PowerPoint.GalleryTransition)
            MyBase.New(document, source)
        End Sub

        Public ReadOnly Property Direction As DocumentFormat.OpenXml.Office2010.PowerPoint.TransitionLeftRightDirectionTypeValues
            Get
                ' Same absent-attribute behavior as FlipTransition.Direction: the default
                ' direction value comes back.
                If Source.Direction Is Nothing Then
                    Return Nothing
                End If
                Return Source.Direction.Value
            End Get
        End Property
    End Class


End Namespace
