' Wraps a 3-D light rig and exposes its direction and rig type as the library's enum values.
Namespace PowerPoint2013Wrapper.Drawing

    Public Class LightRig
        Inherits Wrapper(Of DocumentFormat.OpenXml.Drawing.LightRig)

        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Drawing.LightRig)
            MyBase.New(document, source)
        End Sub

        Public ReadOnly Property Direction As DocumentFormat.OpenXml.Drawing.LightRigDirectionValues
            Get
                ' Read straight from the attribute on each access, with no cached copy and no
                ' default substituted.
                Return Source.Direction.Value
            End Get
        End Property

        Public ReadOnly Property Rig As DocumentFormat.OpenXml.Drawing.LightRigValues
            Get
                ' Same as Direction: the rig type comes straight from its attribute on every read.
                Return Source.Rig.Value
            End Get
        End Property
    End Class

End Namespace
