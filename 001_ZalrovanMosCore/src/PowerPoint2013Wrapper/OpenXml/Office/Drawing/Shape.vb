' Wraps an Office 2010 drawing shape and its text body, offering several views of the text. The
' shape wrapper builds its TextBody wrapper eagerly in the constructor. The TextBody wrapper
' builds its BodyProperties and Paragraphs lazily, reusing the DrawingML wrapper types. InnerText,
' Text and RunTexts are recomputed from the raw element on every read and differ in scope and
' separators. IsTextBox reads the nonvisual shape properties.
Imports DocumentFormat.OpenXml.Drawing
Imports System.Collections.Generic
Imports System.Linq
Imports System.Text
Imports Zalrovan.Mos.Core.PowerPoint2013Wrapper.OpenXml.Office.Drawing

Namespace PowerPoint2013Wrapper.OpenXml.Office.Drawing

    Public Class Shape
        Inherits Wrapper(Of DocumentFormat.OpenXml.Office.Drawing.Shape)

        ''' <summary>
        ''' Set once in the constructor; it stays Nothing when the shape has no text body.
        ''' </summary>
        Private ReadOnly _textBody As TextBody

        Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Office.Drawing.Shape)
            MyBase.New(document, source)

            If Source.TextBody IsNot Nothing Then
                _textBody = New TextBody(document, Source.TextBody)
            End If
        End Sub

        ''' <summary>
        ''' テキスト
        ''' </summary>
        Public ReadOnly Property TextBody As TextBody
            Get
                Return _textBody
            End Get
        End Property

        ''' <summary>
        ''' TextBody内のテキスト
        ''' </summary>
        Public ReadOnly Property InnerText As String
            Get
                ' Comes straight from the Open XML SDK and covers text anywhere under the shape,
                ' not only in the text body, with nothing inserted between paragraphs.
                Return Source.InnerText
            End Get
        End Property

        ''' <summary>
        ''' 最初の文字列のテキストボックス内のテキスト
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                ' Built fresh on each read; with no text body, the result is the empty string.
                Dim sb = New StringBuilder
                If Source.TextBody Is Nothing Then
                    Return sb.ToString()
                End If
                ' Walks runs at any depth below the text body, takes only the first a:t of each
                ' and joins them without separators: paragraphs "Hello" and "World" give
                ' "HelloWorld", unlike the line-broken join in Drawing.TextBody.Text.
                Using enumerator = Source.TextBody.Descendants(Of DocumentFormat.OpenXml.Drawing.Run)().GetEnumerator()
                    While enumerator.MoveNext()
                        Dim runElement = enumerator.Current
                        Dim text1 = runElement.Elements(Of DocumentFormat.OpenXml.Drawing.Text).FirstOrDefault()
                        ' Runs without an a:t child add nothing to the result.
                        If text1 Is Nothing Then
                        Else
                            sb.Append(text1.Text)
                        End If
                    End While
                End Using
                Return sb.ToString()
            End Get
        End Property

        ''' <summary>
        ''' 文字列一覧
        ''' </summary>
        Public ReadOnly Property RunTexts As List(Of String)
            Get
                Dim runTexts1 = New List(Of String)
                ' Looks at all a:r elements under the shape, including runs nested inside the
                ' text body's paragraphs. A new list is returned on each read.
                Using enumerator = Source.Descendants(Of DocumentFormat.OpenXml.Drawing.Run)().GetEnumerator()
                    Dim runElement As DocumentFormat.OpenXml.Drawing.Run
                    While enumerator.MoveNext()
                        runElement = enumerator.Current
                        runTexts1.Add(runElement.InnerText)
                    End While
                End Using
                Return runTexts1
            End Get
        End Property

        Public ReadOnly Property IsTextBox As Boolean
            Get
                ' Returns False when any link in the nonvisual property chain is missing, so an
                ' absent TextBox attribute reads the same as one set to false.
                If Source.ShapeNonVisualProperties Is Nothing OrElse
                    Source.ShapeNonVisualProperties.NonVisualDrawingShapeProperties Is Nothing OrElse
                    Source.ShapeNonVisualProperties.NonVisualDrawingShapeProperties.TextBox Is Nothing Then

                    Return False
                End If
                Return Source.ShapeNonVisualProperties.NonVisualDrawingShapeProperties.TextBox.Value
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Wraps the Office 2010 text body and reuses the DrawingML BodyProperties and Paragraphs
    ''' wrappers for its children.
    ''' </summary>
    Public Class TextBody
        Inherits Wrapper(Of DocumentFormat.OpenXml.Office.Drawing.TextBody)

        ''' <summary>
        ''' Both caches are filled on first access by their getters and then reused.
        ''' </summary>
        Private _bodyProperties As Zalrovan.Mos.Core.PowerPoint2013Wrapper.Drawing.BodyProperties
        Private _paragraphs As Zalrovan.Mos.Core.PowerPoint2013Wrapper.Drawing.Paragraphs

        Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Office.Drawing.TextBody)
            MyBase.New(document, source)
        End Sub

        ''' <summary>
        ''' <a:bodyPr>
        ''' </summary>
        Public ReadOnly Property BodyProperties As Zalrovan.Mos.Core.PowerPoint2013Wrapper.Drawing.BodyProperties
            Get
                If Source.BodyProperties Is Nothing Then
                    Return Nothing
                End If
                If _bodyProperties Is Nothing Then
                    _bodyProperties = New Zalrovan.Mos.Core.PowerPoint2013Wrapper.Drawing.BodyProperties(Document, Source.BodyProperties)
                End If
                Return _bodyProperties
            End Get
        End Property

        ''' <summary>
        ''' <a:p>
        ''' </summary>
        Public ReadOnly Property Paragraphs As Zalrovan.Mos.Core.PowerPoint2013Wrapper.Drawing.Paragraphs
            Get
                ' Checked on every read; a body with no a:p children yields Nothing rather than an
                ' empty collection.
                If Source.Elements(Of DocumentFormat.OpenXml.Drawing.Paragraph).Count = 0 Then
                    Return Nothing
                End If
                If _paragraphs Is Nothing Then
                    ' The Paragraphs collection is given this wrapper itself rather than the raw
                    ' element.
                    _paragraphs = New Zalrovan.Mos.Core.PowerPoint2013Wrapper.Drawing.Paragraphs(Document, Me)
                End If
                Return _paragraphs
            End Get
        End Property

    End Class

End Namespace
