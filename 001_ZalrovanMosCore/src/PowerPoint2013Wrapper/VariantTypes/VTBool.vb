' Wraps a variant boolean and reads it by lowercasing its text and matching "true", so "TRUE"
' gives True and any other text, such as "1", gives False.
Option Explicit On
Option Strict On

Imports DocumentFormat.OpenXml.VariantTypes

Namespace PowerPoint2013Wrapper.VariantTypes
  Public Class VTBool
    Inherits Wrapper(Of DocumentFormat.OpenXml.VariantTypes.VTBool)
    Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.VariantTypes.VTBool)
      MyBase.New(document, source)
    End Sub
    Public ReadOnly Property Value As Boolean
      Get
        Return "true".Equals(Source.Text.ToLower)
      End Get
    End Property
  End Class
End Namespace
