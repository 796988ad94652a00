' Exposes the X rotation, Y rotation and right-angle-axes children of a chart's 3-D view as
' wrappers created on first access and reused afterwards. Each getter checks the live XML first,
' so removing a child makes its property return Nothing even when a wrapper is cached. A cached
' wrapper stays bound to the element it was created for. Unlike the plot area wrappers, no slide
' is stored or passed down.
Imports DocumentFormat.OpenXml.Packaging
Imports C = DocumentFormat.OpenXml.Drawing.Charts

Namespace PowerPoint2013Wrapper.Charts
    Public Class View3D
        Inherits Wrapper(Of C.View3D)

        Public Sub New(document As PresentationDocument, source As C.View3D)
            MyBase.New(document, source)
        End Sub

        ''' <summary>
        ''' Filled by the first RotateX read that finds a child. RotateY and RightAngleAxes follow
        ''' the same pattern with their own cache fields.
        ''' </summary>
        Private _rotateX As RotateX
        Public ReadOnly Property RotateX As RotateX
            Get
                If Me.Source.RotateX Is Nothing Then
                    Return Nothing
                Else
                    If _rotateX Is Nothing Then
                        _rotateX = New RotateX(Me.Document, Me.Source.RotateX)
                    End If
                    Return _rotateX
                End If
            End Get
        End Property

        Private _rotateY As RotateY
        Public ReadOnly Property RotateY As RotateY
            Get
                If Me.Source.RotateY Is Nothing Then
                    Return Nothing
                Else
                    If _rotateY Is Nothing Then
                        _rotateY = New RotateY(Me.Document, Me.Source.RotateY)
                    End If
                    Return _rotateY
                End If
            End Get
        End Property

        Private _rightAngleAxes As RightAngleAxes
        Public ReadOnly Property RightAngleAxes As RightAngleAxes
            Get
                If Me.Source.RightAngleAxes Is Nothing Then
                    Return Nothing
                Else
                    If _rightAngleAxes Is Nothing Then
                        _rightAngleAxes = New RightAngleAxes(Me.Document, Me.Source.RightAngleAxes)
                    End If
                    Return _rightAngleAxes
                End If
            End Get
        End Property
    End Class
End Namespace
