' Holds an opened Open XML package for its lifetime: the constructor hands the file to the
' subclass's Open, keeps the returned package, and Close or Dispose later release it. Subclasses
' also get helpers that compare two simple-typed values, either by exact text or as integers
' within a tolerance.
Option Explicit On
Option Strict On
Imports System.Runtime.CompilerServices
Imports DocumentFormat.OpenXml

Public MustInherit Class OpenXmlDocument
  Implements IDisposable
  Protected ReadOnly _document As DocumentFormat.OpenXml.Packaging.OpenXmlPackage
  Public Overridable ReadOnly Property Document As DocumentFormat.OpenXml.Packaging.OpenXmlPackage
    Get
      Return _document
    End Get
  End Property
  Public Sub New(file As IO.FileInfo)
    ' Open is overridable and runs here, inside the base constructor, so an override cannot rely
    ' on fields its own class sets in its constructor.
    _document = Open(file)
  End Sub
  Protected MustOverride Function Open(file As IO.FileInfo) As DocumentFormat.OpenXml.Packaging.OpenXmlPackage
  Public Sub Close()
    _document.Close()
  End Sub

#Region "OpenXmlSimpleType を比較するメソッド"
  Protected Function IsSameVal_OpenXmlSimpleType(Of T As OpenXmlSimpleType)(arg0 As T, arg1 As T) As Boolean
    If arg0 Is Nothing AndAlso arg1 Is Nothing Then
      Return True
    ElseIf arg0 Is Nothing OrElse arg1 Is Nothing Then
      Return False
    ElseIf Not arg0.HasValue AndAlso Not arg1.HasValue Then
      Return True
    End If
    ' This is also reached when only one side has a value, and then the text comparison decides.
    Return (arg0.InnerText = arg1.InnerText)
  End Function
  Protected Function IsSameVal_OpenXmlSimpleType(Of T As OpenXmlSimpleType)(arg0 As T, arg1 As T, permissibleRange As Integer) As Boolean
    If arg0 Is Nothing AndAlso arg1 Is Nothing Then
      Return True
    ElseIf arg0 Is Nothing OrElse arg1 Is Nothing Then
      Return False
    ElseIf Not arg0.HasValue AndAlso Not arg1.HasValue Then
      Return True
    End If
    Dim isSameVal = (arg0.InnerText = arg1.InnerText)
    Dim x As Integer
    ' The tolerance applies only when both texts parse as integers; otherwise the exact text
    ' result stands. Example: "10" against "12" with a range of 2 checks 10 <= 10 <= 14, so the
    ' result is True.
    If Not Integer.TryParse(arg0.InnerText, x) Then
      Return isSameVal
    End If
    Dim y As Integer
    If Not Integer.TryParse(arg1.InnerText, y) Then
      Return isSameVal
    End If
    Return (y - permissibleRange <= x AndAlso x <= y + permissibleRange)
  End Function
#End Region

#Region " IDisposable Support "
  Private disposedValue As Boolean
  Protected Overridable Sub Dispose(disposing As Boolean)
    If Not Me.disposedValue Then
      If disposing Then
        If _document IsNot Nothing Then
          _document.Dispose()
        End If
      End If
    End If
    Me.disposedValue = True
  End Sub
  Public Sub Dispose() Implements IDisposable.Dispose
    Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub
#End Region
End Class
