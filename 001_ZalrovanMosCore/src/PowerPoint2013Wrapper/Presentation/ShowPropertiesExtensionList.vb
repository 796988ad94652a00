' Wraps a show-properties extension list by turning each extension child into a
' ShowPropertiesExtension wrapper as soon as the list is built. Each extension exposes its Office
' 2010 laser color child on demand: the wrapper is created on the first read and cached, and the
' property returns Nothing when the element is missing.
Imports DocumentFormat.OpenXml

Namespace PowerPoint2013Wrapper.Presentation


    Public Class ShowPropertiesExtension
        Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.ShowPropertiesExtension)

        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Presentation.ShowPropertiesExtension)
            MyBase.New(document, source)
        End Sub

        Private _laserColor As PowerPoint2013Wrapper.P14.LaserColor

        Public ReadOnly Property LaserColor() As PowerPoint2013Wrapper.P14.LaserColor
            Get
                If Source.Elements(Of DocumentFormat.OpenXml.Office2010.PowerPoint.LaserColor)().Count = 0 Then
                    Return Nothing
                Else
                    ' The cache is filled only after a laser color element has been found. The
                    ' presence check runs before the cache on every read, so a removed element
                    ' makes the property return Nothing again even after a wrapper was cached.
                    If _laserColor Is Nothing Then
                        _laserColor = New PowerPoint2013Wrapper.P14.LaserColor(Me.Document, Source.Elements(Of DocumentFormat.OpenXml.Office2010.PowerPoint.LaserColor)().FirstOrDefault())
                    End If

                    Return _laserColor
                End If
            End Get
        End Property

    End Class


    Public Class ShowPropertiesExtensionList
        Inherits ListWrapper(Of DocumentFormat.OpenXml.Presentation.ShowPropertiesExtensionList, ShowPropertiesExtension)

        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Presentation.ShowPropertiesExtensionList)
            MyBase.New(document, source)

            ' Children are wrapped in document order, so list positions match the order of the
            ' extension elements under the source list.
            For Each sp As DocumentFormat.OpenXml.Presentation.ShowPropertiesExtension In source.Elements(Of DocumentFormat.OpenXml.Presentation.ShowPropertiesExtension)()
                Me.Add(New ShowPropertiesExtension(document, sp))
            Next
        End Sub

    End Class


End Namespace
