' Wraps a chart drawing part, building the UserShapes wrapper for its cdr:userShapes root in the
' constructor and handing it the document and the owning slide.
Imports System.Collections.Generic
Imports DocumentFormat.OpenXml.Packaging
Imports Zalrovan.Mos.Core.PowerPoint2013Wrapper.Presentation

Namespace PowerPoint2013Wrapper.OpenXml.Packaging

    Public Class ChartDrawingPart
        Inherits Wrapper(Of DocumentFormat.OpenXml.Packaging.ChartDrawingPart)

        Private ReadOnly _slide As Slide
        Private ReadOnly _userShapes As Charts.UserShapes
        Private ReadOnly _imageParts As IEnumerable(Of ImagePart)

        Sub New(document As PresentationDocument, slide As Slide, source As DocumentFormat.OpenXml.Packaging.ChartDrawingPart)
            MyBase.New(document, source)
            ' With no userShapes root, _userShapes stays Nothing and UserShapes returns Nothing;
            ' the part is read only once, so later changes to it aren't reflected.
            If source.UserShapes IsNot Nothing Then
                _userShapes = New Charts.UserShapes(document, slide, source.UserShapes)
            End If
        End Sub


        ''' <summary>
        ''' <cdr:userShapes>
        ''' </summary>
        Public ReadOnly Property UserShapes As Charts.UserShapes
            Get
                Return _userShapes
            End Get
        End Property
    End Class
End Namespace
