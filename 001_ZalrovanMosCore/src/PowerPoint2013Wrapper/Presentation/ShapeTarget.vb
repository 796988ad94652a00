Imports DocumentFormat.OpenXml
Imports Zalrovan.Mos.Core.PowerPoint2013Wrapper
Namespace PowerPoint2013Wrapper.Presentation
    ''' <summary>
    ''' Read-only view over a ShapeTarget element that exposes its spid attribute as a plain string.
    ''' </summary>
    Public Class ShapeTarget
        Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.ShapeTarget)

        Public ReadOnly Property ShapeId As String
            Get
                ' An absent spid attribute yields Nothing, not an empty string.
                If Source.ShapeId Is Nothing Then Return Nothing
                ' Unwraps the attribute's StringValue into the raw String it holds.
                Return Source.ShapeId.Value
            End Get
        End Property
        
        ''' <summary>
        ''' Passes the document and element to the base Wrapper, reading nothing itself.
        ''' </summary>
        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Presentation.ShapeTarget)
            MyBase.New(document, source)
        End Sub
    End Class
End Namespace
