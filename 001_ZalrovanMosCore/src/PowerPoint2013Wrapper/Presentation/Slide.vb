' Wraps the slide-related Open XML elements of a presentation in read-only objects, each paired
' with the owning PresentationDocument. Slides and SlideMasters collect their parts from the
' document once, at construction. They then sort by each part's position in the presentation's id
' lists, so list order follows the presentation and not package enumeration. A Slide builds its
' comment list, shape tree, graphic frames and layout wrapper eagerly. Many other wrappers create
' a child wrapper on first read, cache it, and return Nothing when the source element is absent.
Imports DocumentFormat.OpenXml

Namespace PowerPoint2013Wrapper.Presentation


    ''' <summary>
    ''' Wraps one slide element with its commonly used children. The structural children are fixed
    ''' at construction, while the notes slide is looked up on first read.
    ''' </summary>
    Public Class Slide
        Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.Slide)

        ''' <summary>
        ''' コメントリスト
        ''' </summary>
        ''' <remarks></remarks>
        Private ReadOnly m_commentList As CommentList

        ''' <summary>
        ''' シェイプツリー
        ''' </summary>
        ''' <remarks></remarks>
        Private ReadOnly m_shapeTree As ShapeTree

        ''' <summary>
        ''' 図形リスト
        ''' </summary>
        ''' <remarks></remarks>
        Private ReadOnly m_graphicFrames As GraphicFrames

        ''' <summary>
        ''' スライドレイアウト
        ''' </summary>
        ''' <remarks></remarks>
        Private ReadOnly m_slideLayout As SlideLayout

        ''' <summary>
        ''' Holds a wrapper for the first AlternateContent child only and is set in the constructor.
        ''' It stays Nothing when the slide has no such child, so callers of AlternateContent must
        ''' check for Nothing.
        ''' </summary>
        Private ReadOnly m_alternateContent As PowerPoint2013Wrapper.OpenXml.AlternateContent

        ''' <summary>
        ''' タイミング
        ''' </summary>
        ''' <remarks></remarks>
        Private ReadOnly m_timing As Timing

        ''' <summary>
        ''' ノートスライド
        ''' </summary>
        ''' <remarks></remarks>
        Private m_notesSlide As NotesSlide

        ''' <summary>
        ''' The comment list, shape tree and graphic frames are given this Slide rather than the raw
        ''' element, and they are built after the base constructor has run, so the wrapper already
        ''' holds its document and source. The layout wrapper is built eagerly through
        ''' GetSlideLayoutSource. Timing and alternate content are optional and stay Nothing when
        ''' their elements are missing.
        ''' </summary>
        Public Sub New(document As PresentationDocument, slide As DocumentFormat.OpenXml.Presentation.Slide)
            MyBase.New(document, slide)
            m_commentList = New CommentList(document, Me)
            m_shapeTree = New ShapeTree(document, Me)
            m_graphicFrames = New GraphicFrames(document, Me)
            m_slideLayout = New SlideLayout(document, Me.GetSlideLayoutSource(slide))

            If 0 < Me.Source.Elements(Of DocumentFormat.OpenXml.AlternateContent)().Count Then
                m_alternateContent = New PowerPoint2013Wrapper.OpenXml.AlternateContent(document, Me.Source.Elements(Of DocumentFormat.OpenXml.AlternateContent)().FirstOrDefault())
            End If

            If Source.Timing IsNot Nothing Then
                m_timing = New Timing(document, Source.Timing)
            End If

        End Sub

        Public ReadOnly Property CommentList() As CommentList
            Get
                Return m_commentList
            End Get
        End Property

        Public ReadOnly Property ShapeTree() As ShapeTree
            Get
                Return m_shapeTree
            End Get
        End Property

        Public ReadOnly Property GraphicFrames() As GraphicFrames
            Get
                Return m_graphicFrames
            End Get
        End Property

        ''' <summary>
        ''' This is always set, because the constructor builds it unconditionally from the slide's
        ''' layout part.
        ''' </summary>
        Public ReadOnly Property SlideLayout() As SlideLayout
            Get
                Return m_slideLayout
            End Get
        End Property

        Public ReadOnly Property AlternateContent() As PowerPoint2013Wrapper.OpenXml.AlternateContent
            Get
                Return m_alternateContent
            End Get
        End Property

        Public ReadOnly Property Timing() As Timing
            Get
                Return m_timing
            End Get
        End Property


        ''' <summary>
        ''' A missing show attribute means the slide is shown, so only an attribute that is present
        ''' with a false value returns False. For example, no attribute gives True, while show set
        ''' to 0 gives False.
        ''' </summary>
        Public ReadOnly Property Show() As Boolean
            Get
                If Me.Source.Show Is Nothing Then
                    Return True
                Else
                    Return Me.Source.Show.Value
                End If
            End Get
        End Property

        ''' <summary>
        ''' The notes part is checked on every read, before the cache, so a slide without one
        ''' returns Nothing each time and the cache stays empty. Once the wrapper is built, every
        ''' later read returns that same NotesSlide wrapper.
        ''' </summary>
        Public ReadOnly Property NotesSlide() As NotesSlide
            Get
                If Me.Source.SlidePart.NotesSlidePart Is Nothing Then
                    Return Nothing
                Else
                    If m_notesSlide Is Nothing Then
                        m_notesSlide = New NotesSlide(Me.Document, Me.Source.SlidePart.NotesSlidePart.NotesSlide)
                    End If

                    Return m_notesSlide
                End If
            End Get
        End Property

        ''' <summary>
        ''' Follows the slide part's relationship to its layout part and casts that part's root
        ''' element to a SlideLayout. No presence check is made, so every slide passed to the Slide
        ''' constructor is expected to have a layout part.
        ''' </summary>
        Private Function GetSlideLayoutSource(slide As DocumentFormat.OpenXml.Presentation.Slide) As DocumentFormat.OpenXml.Presentation.SlideLayout
            Return CType(slide.SlidePart.SlideLayoutPart.RootElement, DocumentFormat.OpenXml.Presentation.SlideLayout)
        End Function


    End Class


    ''' <summary>
    ''' Wraps a slide layout root element and exposes only its name.
    ''' </summary>
    Public Class SlideLayout
        Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.SlideLayout)


        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Presentation.SlideLayout)
            MyBase.New(document, source)
        End Sub

        ''' <summary>
        ''' Reads the name attribute of the layout's common slide data and returns Nothing when that
        ''' attribute is absent. The common slide data element itself is dereferenced without a
        ''' check.
        ''' </summary>
        Public ReadOnly Property Name() As String
            Get
                If Me.Source.CommonSlideData.Name Is Nothing Then
                    Return Nothing
                End If
                Return Me.Source.CommonSlideData.Name.Value
            End Get
        End Property

    End Class


    ''' <summary>
    ''' Wraps a slide master. None of its children are wrapped at construction; each getter inspects
    ''' the source element when it is read.
    ''' </summary>
    Public Class SlideMaster
        Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.SlideMaster)

        ''' <summary>
        ''' 一般スライドデータ
        ''' </summary>
        ''' <remarks></remarks>
        Private _commonSlideData As CommonSlideData

        ''' <summary>
        ''' 代替コンテンツコレクション
        ''' </summary>
        ''' <remarks></remarks>
        Private _alternateContent As PowerPoint2013Wrapper.OpenXml.AlternateContent

        ''' <summary>
        ''' テキストスタイル
        ''' </summary>
        ''' <remarks></remarks>
        Private _textStyles As TextStyles

        ''' <summary>
        ''' カラーマップ
        ''' </summary>
        ''' <remarks></remarks>
        Private _colorMap As ColorMap

        ''' <summary>
        ''' カラーマップ上書き
        ''' </summary>
        ''' <remarks></remarks>
        Private _colorMapOverride As ColorMapOverride

        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Presentation.SlideMaster)
            MyBase.New(document, source)
        End Sub

        ''' <summary>
        ''' Built once and cached while the element exists. The master passes itself as a third
        ''' argument, which none of the other child wrappers in this class receive.
        ''' </summary>
        Public ReadOnly Property CommonSlideData() As CommonSlideData
            Get
                If Me.Source.CommonSlideData Is Nothing Then
                    Return Nothing
                Else
                    If _commonSlideData Is Nothing Then
                        _commonSlideData = New CommonSlideData(Me.Document, Me.Source.CommonSlideData, Me)
                    End If

                    Return _commonSlideData
                End If
            End Get
        End Property

        ''' <summary>
        ''' When an AlternateContent child exists, every read creates a new wrapper for the first
        ''' one and stores it over the field. Successive reads therefore return different instances,
        ''' and the field does not act as a cache here.
        ''' </summary>
        Public ReadOnly Property AlternateContent() As PowerPoint2013Wrapper.OpenXml.AlternateContent
            Get
                If Me.Source.Elements(Of DocumentFormat.OpenXml.AlternateContent)().Count = 0 Then
                    Return Nothing
                Else
                    If Me.Source.Elements(Of DocumentFormat.OpenXml.AlternateContent)().FirstOrDefault() IsNot Nothing Then
                        _alternateContent = New PowerPoint2013Wrapper.OpenXml.AlternateContent(Me.Document, Me.Source.Elements(Of DocumentFormat.OpenXml.AlternateContent)().FirstOrDefault())
                    End If

                    Return _alternateContent
                End If
            End Get
        End Property

        Public ReadOnly Property TextStyles() As TextStyles
            Get
                If Me.Source.TextStyles Is Nothing Then
                    Return Nothing
                Else
                    If _textStyles Is Nothing Then
                        _textStyles = New TextStyles(Me.Document, Me.Source.TextStyles)
                    End If

                    Return _textStyles
                End If
            End Get
        End Property

        ''' <summary>
        ''' Follows the AlternateContent pattern: while a color map child exists, each read wraps
        ''' the first one anew.
        ''' </summary>
        Public ReadOnly Property ColorMap() As ColorMap
            Get
                If Me.Source.Elements(Of DocumentFormat.OpenXml.Presentation.ColorMap)().Count = 0 Then
                    Return Nothing
                Else
                    If Me.Source.Elements(Of DocumentFormat.OpenXml.Presentation.ColorMap)().FirstOrDefault() IsNot Nothing Then
                        _colorMap = New ColorMap(Me.Document, Me.Source.Elements(Of DocumentFormat.OpenXml.Presentation.ColorMap)().FirstOrDefault())
                    End If

                    Return _colorMap
                End If
            End Get
        End Property

        ''' <summary>
        ''' Works the same way as ColorMap: each read rebuilds the wrapper from the first color map
        ''' override child, and it returns Nothing when there is none.
        ''' </summary>
        Public ReadOnly Property ColorMapOverride() As ColorMapOverride
            Get
                If Me.Source.Elements(Of DocumentFormat.OpenXml.Presentation.ColorMapOverride)().Count = 0 Then
                    Return Nothing
                Else
                    If Me.Source.Elements(Of DocumentFormat.OpenXml.Presentation.ColorMapOverride)().FirstOrDefault() IsNot Nothing Then
                        _colorMapOverride = New ColorMapOverride(Me.Document, Me.Source.Elements(Of DocumentFormat.OpenXml.Presentation.ColorMapOverride)().FirstOrDefault())
                    End If

                    Return _colorMapOverride
                End If
            End Get
        End Property


    End Class


    ''' <summary>
    ''' Lists every slide master of the presentation, filled and ordered once at construction, so
    ''' later changes to the package are not picked up.
    ''' </summary>
    Public Class SlideMasters
        Inherits VirtualListWrapper(Of PowerPoint2013Wrapper.Presentation.SlideMaster)

        Public Sub New(document As PresentationDocument)
            MyBase.New(document)
            Me.Initialize(document)
        End Sub

        ''' <summary>
        ''' Adds one wrapper per slide master part in the order the package enumerates them. It then
        ''' sorts by each master's position in the presentation's slide master id list, so list
        ''' order follows that list rather than part enumeration.
        ''' </summary>
        Private Sub Initialize(document As PresentationDocument)
            For Each slideMasterPart As DocumentFormat.OpenXml.Packaging.SlideMasterPart In document.Document.PresentationPart.SlideMasterParts
                Me.Add(New SlideMaster(document, CType(slideMasterPart.RootElement, DocumentFormat.OpenXml.Presentation.SlideMaster)))
            Next

            Me.Sort(New SlideMasterNumberComparer(document))
        End Sub

        Private Class SlideMasterNumberComparer
            Implements IComparer(Of SlideMaster)

            Private ReadOnly _document As PresentationDocument

            Public Sub New(document As PresentationDocument)
                _document = document
            End Sub

            ''' <summary>
            ''' Maps each master's part URI to its id through SlideMasterIdList, finds that id's
            ''' index among the list's values, and compares the two indexes. For example, if the
            ''' values are 7, 3 and 5 in that order, the master with id 3 is at index 1 and sorts
            ''' before id 5 at index 2. The values are copied into a new list on every comparison.
            ''' </summary>
            Public Function Compare(x As SlideMaster, y As SlideMaster) As Integer Implements IComparer(Of SlideMaster).Compare
                Dim x_uri As String = x.Source.SlideMasterPart.Uri.ToString
                Dim y_uri As String = y.Source.SlideMasterPart.Uri.ToString

                Dim x_id As UInteger = _document.Presentation.SlideMasterIdList(x_uri)
                Dim y_id As UInteger = _document.Presentation.SlideMasterIdList(y_uri)

                Dim x_number As Integer = _document.Presentation.SlideMasterIdList.Values.ToList().IndexOf(x_id)
                Dim y_number As Integer = _document.Presentation.SlideMasterIdList.Values.ToList().IndexOf(y_id)

                Return x_number.CompareTo(y_number)
            End Function
        End Class

    End Class


    ''' <summary>
    ''' Lists every slide in presentation order and also indexes the slides by slide id. Both are
    ''' fixed at construction.
    ''' </summary>
    Public Class Slides
        Inherits VirtualListWrapper(Of PowerPoint2013Wrapper.Presentation.Slide)

        ''' <summary>
        ''' スライドＩｄのディクショナリー
        ''' </summary>
        ''' <remarks></remarks>
        Private _slideIdDictionary As New Dictionary(Of UInteger, Slide)


        ''' <summary>
        ''' Holds every slide id in ascending numeric order once Initialize has run. That order can
        ''' differ from the order of the Slides list itself, and GetByCreateIndex indexes into this
        ''' list.
        ''' </summary>
        Private _slideIds As New List(Of UInteger)

        Public Sub New(document As PresentationDocument)
            MyBase.New(document)
            Me.Initialize(document)
        End Sub

        ''' <summary>
        ''' For each slide part, wraps its slide and looks up its id in SlideIdList by the part URI,
        ''' storing the slide in the dictionary and the id in the id list; Dictionary.Add throws if
        ''' two parts map to the same id. The list is then sorted by id-list position and the ids by
        ''' value. So ids 260, 256 and 258 in presentation order leave the slides in that order, but
        ''' the ids become 256, 258, 260.
        ''' </summary>
        Private Sub Initialize(document As PresentationDocument)
            Dim newSlide As Slide

            For Each slidePart As DocumentFormat.OpenXml.Packaging.SlidePart In document.SlideParts
                newSlide = New Slide(document, CType(slidePart.RootElement, DocumentFormat.OpenXml.Presentation.Slide))
                Me.Add(newSlide)
                ' The same SlideIdList lookup keys both collections, so a slide's id in the
                ' dictionary and in _slideIds always agree.
                _slideIdDictionary.Add(document.Presentation.SlideIdList(slidePart.Uri.ToString), newSlide)
                _slideIds.Add(document.Presentation.SlideIdList(slidePart.Uri.ToString))
            Next

            Me.Sort(New SlideNumberComparer(document))
            _slideIds.Sort()
        End Sub

        ''' <summary>
        ''' Looks up a slide by its id. An id that no slide part maps to makes the dictionary
        ''' indexer throw KeyNotFoundException.
        ''' </summary>
        Public Function GetById(id As UInteger) As Slide
            Return _slideIdDictionary(id)
        End Function

        ''' <summary>
        ''' Returns the slide with the index-th smallest id, regardless of its place in the
        ''' presentation. With ids 260, 256 and 258, index 1 gives the slide with id 258. An index
        ''' outside 0 to Count minus 1 makes the list indexer throw ArgumentOutOfRangeException.
        ''' </summary>
        Public Function GetByCreateIndex(index As Integer) As Slide
            Return _slideIdDictionary(_slideIds(index))
        End Function

        ''' <summary>
        ''' スライドＩｄのディクショナリー
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property SlideIdDictionary() As Dictionary(Of UInteger, Slide)
            Get
                ' Exposes the dictionary itself rather than a copy, so changes made through it
                ' affect both GetById and GetByCreateIndex.
                Return _slideIdDictionary
            End Get
        End Property

        Private Class SlideNumberComparer
            Implements IComparer(Of Slide)

            Private ReadOnly _document As PresentationDocument

            Public Sub New(document As PresentationDocument)
                _document = document
            End Sub

            ''' <summary>
            ''' Orders slides by the index of their id among SlideIdList's values, the same way the
            ''' master comparer does; the lower index sorts first.
            ''' </summary>
            Public Function Compare(x As Slide, y As Slide) As Integer Implements IComparer(Of Slide).Compare
                Dim x_uri As String = x.Source.SlidePart.Uri.ToString
                Dim y_uri As String = y.Source.SlidePart.Uri.ToString

                Dim x_id As UInteger = _document.Presentation.SlideIdList(x_uri)
                Dim y_id As UInteger = _document.Presentation.SlideIdList(y_uri)

                Dim x_number As Integer = _document.Presentation.SlideIdList.Values.ToList().IndexOf(x_id)
                Dim y_number As Integer = _document.Presentation.SlideIdList.Values.ToList().IndexOf(y_id)

                Return x_number.CompareTo(y_number)
            End Function
        End Class


    End Class


    Public Class SplitTransition
        Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.SplitTransition)

        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Presentation.SplitTransition)
            MyBase.New(document, source)
        End Sub

        ''' <summary>
        ''' An absent direction returns Nothing, which this enum return type turns into the member
        ''' whose underlying value is 0. A missing attribute therefore cannot be told apart from
        ''' that member.
        ''' </summary>
        Public ReadOnly Property Direction() As DocumentFormat.OpenXml.Presentation.TransitionInOutDirectionValues
            Get
                If Me.Source.Direction Is Nothing Then
                    Return Nothing
                Else
                    Return Me.Source.Direction.Value
                End If
            End Get
        End Property

        ''' <summary>
        ''' Uses the same conversion as Direction: a missing orientation comes back as the enum
        ''' member with value 0.
        ''' </summary>
        Public ReadOnly Property Orientation() As DocumentFormat.OpenXml.Presentation.DirectionValues
            Get
                If Me.Source.Orientation Is Nothing Then
                    Return Nothing
                Else
                    Return Me.Source.Orientation.Value
                End If
            End Get
        End Property

    End Class


    Public Class StartConditionList
        Inherits ListWrapper(Of DocumentFormat.OpenXml.Presentation.StartConditionList, Condition)

        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Presentation.StartConditionList)
            MyBase.New(document, source)

            ' Wraps each condition in document order, so list positions match the child order.
            For Each cond As DocumentFormat.OpenXml.Presentation.Condition In source.Elements(Of DocumentFormat.OpenXml.Presentation.Condition)()
                Me.Add(New Condition(document, cond))
            Next
        End Sub

    End Class


    Public Class TargetElement
        Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.TargetElement)

        ''' <summary>
        ''' シェイプ対象
        ''' </summary>
        ''' <remarks></remarks>
        Private _shapeTarget As ShapeTarget

        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Presentation.TargetElement)
            MyBase.New(document, source)
        End Sub

        ''' <summary>
        ''' Cached after the first read that finds a shape target. The presence check runs first on
        ''' every call, so a removed element yields Nothing even when a wrapper was cached.
        ''' </summary>
        Public ReadOnly Property ShapeTarget() As ShapeTarget
            Get
                If Me.Source.ShapeTarget Is Nothing Then
                    Return Nothing
                Else
                    If _shapeTarget Is Nothing Then
                        _shapeTarget = New ShapeTarget(Me.Document, Me.Source.ShapeTarget)
                    End If

                    Return _shapeTarget
                End If
            End Get
        End Property

    End Class


    Public Class Text
        Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.Text)

        Private ReadOnly _text As String


        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Presentation.Text)
            MyBase.New(document, source)
            ' The text is read once here and held, so a later change to the source element's text
            ' is not seen through Text.
            _text = source.Text
        End Sub

        Public ReadOnly Property Text() As String
            Get
                Return _text
            End Get
        End Property

    End Class


    ''' <summary>
    ''' Wraps a text body. Paragraphs are wrapped up front, body properties on first read, and the
    ''' joined text on the first read of Text.
    ''' </summary>
    Public Class TextBody
        Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.TextBody)

        ''' <summary>
        ''' 本文プロパティ
        ''' </summary>
        ''' <remarks></remarks>
        Private _bodyProperties As PowerPoint2013Wrapper.Drawing.BodyProperties

        ''' <summary>
        ''' 段落リスト
        ''' </summary>
        ''' <remarks></remarks>
        Private ReadOnly _paragraphs As PowerPoint2013Wrapper.Drawing.Paragraphs

        ''' <summary>
        ''' テキスト
        ''' </summary>
        ''' <remarks></remarks>
        Private _text As String = Nothing

        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Presentation.TextBody)
            MyBase.New(document, source)

            ' Paragraphs receives this wrapper rather than the raw element and is built only once,
            ' at construction.
            _paragraphs = New PowerPoint2013Wrapper.Drawing.Paragraphs(document, Me)
        End Sub

        ''' <summary>
        ''' Follows the same on-demand pattern: it returns Nothing while the element is absent and
        ''' otherwise one cached wrapper.
        ''' </summary>
        Public ReadOnly Property BodyProperties() As PowerPoint2013Wrapper.Drawing.BodyProperties
            Get
                If Me.Source.BodyProperties Is Nothing Then
                    Return Nothing
                Else
                    If _bodyProperties Is Nothing Then
                        _bodyProperties = New PowerPoint2013Wrapper.Drawing.BodyProperties(Me.Document, Me.Source.BodyProperties)
                    End If

                    Return _bodyProperties
                End If
            End Get
        End Property

        Public ReadOnly Property Paragraphs() As PowerPoint2013Wrapper.Drawing.Paragraphs
            Get
                Return _paragraphs
            End Get
        End Property

        ''' <summary>
        ''' テキスト
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Text() As String
            Get
                ' Built on first read and cached. Paragraph texts are joined with a line break
                ' between consecutive paragraphs and none after the last one, which is identified
                ' through Equals against Paragraphs.LastOrDefault. For example, paragraphs A, B
                ' and C give A, newline, B, newline, C. With no paragraphs the result is an empty
                ' string, and once cached, later paragraph changes are not reflected.
                If _text Is Nothing Then
                    Dim sb As New System.Text.StringBuilder

                    For Each paragraph As PowerPoint2013Wrapper.Drawing.Paragraph In Me.Paragraphs
                        sb.Append(paragraph.Text)

                        If Not paragraph.Equals(Me.Paragraphs.LastOrDefault) Then
                            sb.AppendLine()
                        End If
                    Next

                    _text = sb.ToString
                End If

                Return _text
            End Get
        End Property

    End Class


    Public Class TextStyles
        Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.TextStyles)

        ''' <summary>
        ''' 本文スタイル
        ''' </summary>
        ''' <remarks></remarks>
        Private ReadOnly _bodyStyle As BodyStyle


        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Presentation.TextStyles)
            MyBase.New(document, source)

            ' The body style is wrapped eagerly and stays Nothing when the element is absent.
            If source.BodyStyle IsNot Nothing Then
                _bodyStyle = New BodyStyle(document, source.BodyStyle)
            End If
        End Sub

        Public ReadOnly Property BodyStyle() As BodyStyle
            Get
                Return _bodyStyle
            End Get
        End Property


    End Class


    ''' <summary>
    ''' Wraps one animate value, exposing its variant value element as is and its time attribute as
    ''' an integer.
    ''' </summary>
    Public Class TimeAnimateValue
        Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.TimeAnimateValue)

        ''' <summary>
        ''' 共通ビヘイビア
        ''' </summary>
        ''' <remarks></remarks>
        Private _commonBehavior As CommonBehavior

        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Presentation.TimeAnimateValue)
            MyBase.New(document, source)
        End Sub

        Public ReadOnly Property VariantValue() As DocumentFormat.OpenXml.Presentation.VariantValue
            Get
                ' Returns the raw Open XML element rather than a wrapper.
                Return Me.Source.VariantValue
            End Get
        End Property

        Public ReadOnly Property Time() As Integer
            Get
                ' A missing or empty time attribute reads as 0; otherwise the text is converted
                ' with CInt, so 500 gives 500.
                If String.IsNullOrEmpty(Me.Source.Time) Then
                    Return 0
                Else
                    Return CInt(Me.Source.Time)
                End If
            End Get
        End Property

    End Class


    ''' <summary>
    ''' Wraps each animate value child in document order.
    ''' </summary>
    Public Class TimeAnimateValueList
        Inherits ListWrapper(Of DocumentFormat.OpenXml.Presentation.TimeAnimateValueList, TimeAnimateValue)

        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Presentation.TimeAnimateValueList)
            MyBase.New(document, source)

            For Each av As DocumentFormat.OpenXml.Presentation.TimeAnimateValue In source.Elements(Of DocumentFormat.OpenXml.Presentation.TimeAnimateValue)()
                Me.Add(New TimeAnimateValue(document, av))
            Next
        End Sub

    End Class


    Public Class TimeNode
        Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.TimeNode)

        Private ReadOnly _val As UInt32

        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Presentation.TimeNode)
            MyBase.New(document, source)

            ' The field keeps its default of 0 when the val attribute is missing, so an absent
            ' value and an explicit 0 look the same.
            If Not source.Val Is Nothing Then
                _val = source.Val.Value
            End If
        End Sub

        Public ReadOnly Property Val() As UInt32
            Get
                Return _val
            End Get
        End Property

    End Class


    Public Class TimeNodeList
        Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.TimeNodeList)


        Private ReadOnly _parallelTimeNode As ParallelTimeNode

        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Presentation.TimeNodeList)
            MyBase.New(document, source)

            ' Wraps whatever ParallelTimeNode returns, at construction and with no presence check.
            _parallelTimeNode = New ParallelTimeNode(document, source.ParallelTimeNode)
        End Sub

        Public ReadOnly Property ParallelTimeNode() As ParallelTimeNode
            Get
                Return _parallelTimeNode
            End Get
        End Property

    End Class


    ''' <summary>
    ''' Wraps a slide's timing element. Its time node list is wrapped at construction and its build
    ''' list on first read.
    ''' </summary>
    Public Class Timing
        Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.Timing)

        ''' <summary>
        ''' タイムノードリスト
        ''' </summary>
        ''' <remarks></remarks>
        Private ReadOnly _timeNodeList As TimeNodeList

        ''' <summary>
        ''' ビルドリスト
        ''' </summary>
        ''' <remarks></remarks>
        Private _buildList As BuildList

        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Presentation.Timing)
            MyBase.New(document, source)

            ' The time node list is built eagerly and stays Nothing when the timing element has
            ' none.
            If source.TimeNodeList IsNot Nothing Then
                _timeNodeList = New TimeNodeList(document, source.TimeNodeList)
            End If
        End Sub

        Public ReadOnly Property TimeNodeList() As TimeNodeList
            Get
                Return _timeNodeList
            End Get
        End Property

        Public ReadOnly Property BuildList() As BuildList
            Get
                ' Returns the cached build list once it has been built. Until then, each read
                ' checks the source and creates and caches the wrapper only when a build list
                ' element exists.
                If _buildList IsNot Nothing Then
                    Return _buildList
                Else
                    If _buildList Is Nothing Then
                        If Me.Source.BuildList IsNot Nothing Then
                            _buildList = New BuildList(Me.Document, Me.Source.BuildList)
                        End If
                    End If

                    Return _buildList
                End If
            End Get
        End Property

    End Class


    ''' <summary>
    ''' Wraps a transform element; its offset and extents are wrapped on demand.
    ''' </summary>
    Public Class Transform
        Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.Transform)

        Private ReadOnly _slide As Slide

        Public Sub New(document As PresentationDocument, slide As Slide, source As DocumentFormat.OpenXml.Presentation.Transform)
            MyBase.New(document, source)
        End Sub

        ''' <summary>
        ''' オフセット
        ''' </summary>
        ''' <remarks></remarks>
        Private _offset As PowerPoint2013Wrapper.Drawing.Offset

        ''' <summary>
        ''' エクステント
        ''' </summary>
        ''' <remarks></remarks>
        Private _extents As PowerPoint2013Wrapper.Drawing.Extents

        ''' <summary>
        ''' Offset and Extents follow the same on-demand pattern: each read checks the source first,
        ''' then the wrapper is created once and cached.
        ''' </summary>
        Public ReadOnly Property Offset() As PowerPoint2013Wrapper.Drawing.Offset
            Get
                If Me.Source.Offset Is Nothing Then
                    Return Nothing
                Else
                    If _offset Is Nothing Then
                        _offset = New PowerPoint2013Wrapper.Drawing.Offset(Me.Document, Me.Source.Offset)
                    End If

                    Return _offset
                End If
            End Get
        End Property

        Public ReadOnly Property Extents() As PowerPoint2013Wrapper.Drawing.Extents
            Get
                If Me.Source.Extents Is Nothing Then
                    Return Nothing
                Else
                    If _extents Is Nothing Then
                        _extents = New PowerPoint2013Wrapper.Drawing.Extents(Me.Document, Me.Source.Extents)
                    End If

                    Return _extents
                End If
            End Get
        End Property

    End Class


    ''' <summary>
    ''' Exposes which transition kinds a transition element carries. Each kind getter returns
    ''' Nothing when its child is missing, so callers can test several kinds in turn.
    ''' </summary>
    Public Class Transition
        Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.Transition)

        ''' <summary>
        ''' フリップトランジション
        ''' </summary>
        ''' <remarks></remarks>
        Private _flipTransition As PowerPoint2013Wrapper.P14.FlipTransition

        ''' <summary>
        ''' ギャラリートランジション
        ''' </summary>
        ''' <remarks></remarks>
        Private _galleryTransition As PowerPoint2013Wrapper.P14.GalleryTransition

        ''' <summary>
        ''' プリズムトランジション
        ''' </summary>
        ''' <remarks></remarks>
        Private _prismTransition As PowerPoint2013Wrapper.P14.PrismTransition

        ''' <summary>
        ''' 渦巻きトランジション
        ''' </summary>
        ''' <remarks></remarks>
        Private _vortex As PowerPoint2013Wrapper.P14.VortexTransition

        Private _presetTransition As PowerPoint2013Wrapper.P15.PresetTransition

        ''' <summary>
        ''' 分割トランジション
        ''' </summary>
        ''' <remarks></remarks>
        Private _split As SplitTransition

        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Presentation.Transition)
            MyBase.New(document, source)
        End Sub

        ''' <summary>
        ''' フリップトランジション
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property FlipTransition() As PowerPoint2013Wrapper.P14.FlipTransition
            Get
                ' Each transition-kind getter here rechecks its child on every read, then wraps
                ' the first match once and caches it. The flip, gallery, prism and vortex kinds
                ' come from the Office 2010 namespace and the preset kind from the Office 2013
                ' one.
                If Me.Source.Elements(Of DocumentFormat.OpenXml.Office2010.PowerPoint.FlipTransition)().Count = 0 Then
                    Return Nothing
                Else
                    If _flipTransition Is Nothing Then
                        _flipTransition = New PowerPoint2013Wrapper.P14.FlipTransition(Me.Document, Me.Source.Elements(Of DocumentFormat.OpenXml.Office2010.PowerPoint.FlipTransition)().FirstOrDefault())
                    End If

                    Return _flipTransition
                End If
            End Get
        End Property

        Public ReadOnly Property GalleryTransition() As PowerPoint2013Wrapper.P14.GalleryTransition
            Get
                If Me.Source.Elements(Of DocumentFormat.OpenXml.Office2010.PowerPoint.GalleryTransition)().Count = 0 Then
                    Return Nothing
                Else
                    If _galleryTransition Is Nothing Then
                        _galleryTransition = New PowerPoint2013Wrapper.P14.GalleryTransition(Me.Document, Me.Source.Elements(Of DocumentFormat.OpenXml.Office2010.PowerPoint.GalleryTransition)().FirstOrDefault())
                    End If

                    Return _galleryTransition
                End If
            End Get
        End Property

        Public ReadOnly Property PrismTransition() As PowerPoint2013Wrapper.P14.PrismTransition
            Get
                If Me.Source.Elements(Of DocumentFormat.OpenXml.Office2010.PowerPoint.PrismTransition)().Count = 0 Then
                    Return Nothing
                Else
                    If _prismTransition Is Nothing Then
                        _prismTransition = New PowerPoint2013Wrapper.P14.PrismTransition(Me.Document, Me.Source.Elements(Of DocumentFormat.OpenXml.Office2010.PowerPoint.PrismTransition)().FirstOrDefault())
                    End If

                    Return _prismTransition
                End If
            End Get
        End Property

        Public ReadOnly Property Duration() As String
            Get
                ' Returns the duration attribute's text without parsing it, or Nothing when the
                ' attribute is absent.
                If Me.Source.Duration Is Nothing Then
                    Return Nothing
                Else
                    Return Me.Source.Duration.Value
                End If
            End Get
        End Property

        ''' <summary>
        ''' A missing speed attribute is reported as Fast, the format's default, so an absent value
        ''' cannot be told from an explicit fast.
        ''' </summary>
        Public ReadOnly Property Speed() As DocumentFormat.OpenXml.Presentation.TransitionSpeedValues
            Get
                If Me.Source.Speed Is Nothing Then
                    Return DocumentFormat.OpenXml.Presentation.TransitionSpeedValues.Fast
                Else
                    Return Me.Source.Speed.Value
                End If
            End Get
        End Property

        ''' <summary>
        ''' 分割トランジションであるか
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property IsSplit() As Boolean
            Get
                ' Tests only for presence; Split returns the wrapped element itself.
                Return Me.Source.Elements(Of DocumentFormat.OpenXml.Presentation.SplitTransition)().Count <> 0
            End Get
        End Property

        ''' <summary>
        ''' 分割トランジション
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Split() As SplitTransition
            Get
                If Me.Source.Elements(Of DocumentFormat.OpenXml.Presentation.SplitTransition)().Count = 0 Then
                    Return Nothing
                Else
                    If _split Is Nothing Then
                        _split = New SplitTransition(Me.Document, Me.Source.Elements(Of DocumentFormat.OpenXml.Presentation.SplitTransition)().FirstOrDefault())
                    End If

                    Return _split
                End If
            End Get
        End Property

        ''' <summary>
        ''' フェードであるか
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property IsFade() As Boolean
            Get
                ' Tests only whether a fade child exists; this class exposes no wrapper for fade.
                Return Me.Source.Elements(Of DocumentFormat.OpenXml.Presentation.FadeTransition)().Count <> 0
            End Get
        End Property

        Public ReadOnly Property Vortex() As PowerPoint2013Wrapper.P14.VortexTransition
            Get
                If Me.Source.Elements(Of DocumentFormat.OpenXml.Office2010.PowerPoint.VortexTransition)().Count = 0 Then
                    Return Nothing
                Else
                    If _vortex Is Nothing Then
                        _vortex = New PowerPoint2013Wrapper.P14.VortexTransition(Me.Document, Me.Source.Elements(Of DocumentFormat.OpenXml.Office2010.PowerPoint.VortexTransition)().FirstOrDefault())
                    End If

                    Return _vortex
                End If
            End Get
        End Property

        Public ReadOnly Property PresetTransition() As PowerPoint2013Wrapper.P15.PresetTransition
            Get
                If Me.Source.Elements(Of DocumentFormat.OpenXml.Office2013.PowerPoint.PresetTransition)().Count = 0 Then
                    Return Nothing
                Else
                    If _presetTransition Is Nothing Then
                        _presetTransition = New PowerPoint2013Wrapper.P15.PresetTransition(Me.Document, Me.Source.Elements(Of DocumentFormat.OpenXml.Office2013.PowerPoint.PresetTransition)().FirstOrDefault())
                    End If

                    Return _presetTransition
                End If
            End Get
        End Property

    End Class


    Public Class Video
        Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.Video)

        Private _commonMediaNode As CommonMediaNode

        Public Sub New(document As PresentationDocument, source As DocumentFormat.OpenXml.Presentation.Video)
            MyBase.New(document, source)
        End Sub

        Public ReadOnly Property CommonMediaNode() As CommonMediaNode
            Get
                ' Cached on the first read that finds the element, and Nothing while it is absent.
                If Me.Source.CommonMediaNode Is Nothing Then
                    Return Nothing
                Else
                    If _commonMediaNode Is Nothing Then
                        _commonMediaNode = New CommonMediaNode(Me.Document, Me.Source.CommonMediaNode)
                    End If

                    Return _commonMediaNode
                End If
            End Get
        End Property

    End Class

End Namespace


Namespace PowerPoint2013Wrapper


    ''' <summary>
    ''' ドキュメントを保持するリストの基底クラス
    ''' </summary>
    ''' <remarks></remarks>
    Public MustInherit Class VirtualListWrapper(Of T)
        Inherits List(Of T)

        ''' <summary>
        ''' This is the only state the list base keeps: the document handed in, with no source
        ''' element. Subclasses such as Slides and SlideMasters therefore fill the list from the
        ''' document themselves.
        ''' </summary>
        Private ReadOnly _document As PresentationDocument

        ''' <summary>
        ''' Stores the document only; the list starts empty until a subclass adds items.
        ''' </summary>
        Public Sub New(document As PresentationDocument)
            _document = document
        End Sub

        Public ReadOnly Property Document() As PresentationDocument
            Get
                Return _document
            End Get
        End Property

    End Class

End Namespace
