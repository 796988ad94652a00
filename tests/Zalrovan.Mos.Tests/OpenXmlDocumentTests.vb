Imports DocumentFormat.OpenXml
Imports Zalrovan.Mos.Core

Public Class OpenXmlDocumentTests
    Private Class Probe
        Inherits OpenXmlDocument
        Public Sub New()
            MyBase.New(Nothing)
        End Sub
        Protected Overrides Function Open(file As FileInfo) As Packaging.OpenXmlPackage
            Return Nothing
        End Function
        Public Function Same(a As Int32Value, b As Int32Value, range As Integer) As Boolean
            Return IsSameVal_OpenXmlSimpleType(a, b, range)
        End Function
    End Class

    <Fact>
    Public Sub ValuesWithinTheToleranceMatch()
        Dim p As New Probe()
        Assert.True(p.Same(New Int32Value(100), New Int32Value(103), 3))
        Assert.False(p.Same(New Int32Value(100), New Int32Value(104), 3))
    End Sub
End Class
