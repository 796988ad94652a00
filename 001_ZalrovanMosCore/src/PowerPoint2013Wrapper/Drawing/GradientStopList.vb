' Builds a list of GradientStop wrappers, one per gradient stop child, in document order.
Namespace PowerPoint2013Wrapper.Drawing

    Public Class GradientStopList
        Inherits ListWrapper(Of DocumentFormat.OpenXml.Drawing.GradientStopList, GradientStop)

        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Drawing.GradientStopList)
            MyBase.New(document, source)

            ' Only GradientStop children are taken, and an empty stop list gives an empty wrapper.
            For Each Stop1 In source.Elements(Of DocumentFormat.OpenXml.Drawing.GradientStop)()
                Add(New GradientStop(document, Stop1))
            Next
        End Sub
    End Class

End Namespace
