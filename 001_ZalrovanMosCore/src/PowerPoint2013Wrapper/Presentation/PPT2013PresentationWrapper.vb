' Wraps Open XML SDK presentation elements in read-only objects, each tied to the project's
' PresentationDocument and to the SDK element passed to its base constructor, which is then
' reachable as Source. Attributes come back as plain values, with a fixed fallback such as 0, -1,
' False, Nothing or the type's default when the attribute is absent. Child elements come back as
' further wrapper objects. Some are built in the constructor, while others are built on first
' access and cached in a private field. List wrappers fill themselves by walking direct child
' elements, and slide-scoped types carry the owning Slide so nested wrappers can be created with
' it.
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Presentation


Namespace PowerPoint2013Wrapper.Presentation

    ''' <summary>
    ''' Exposes the theme color slot mapping of a color map element. Every property reads Source
    ''' again on each access, so nothing is cached and changes to the element show up immediately.
    ''' </summary>
    Public Class ColorMap
        Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.ColorMap)

        Public Sub New(document As PresentationDocument,
                       source As DocumentFormat.OpenXml.Presentation.ColorMap)
            MyBase.New(document, source)
        End Sub

        ''' <summary>
        ''' When the attribute is absent, Nothing converts to the default value of
        ''' ColorSchemeIndexValues, so a missing attribute cannot be told apart from that default.
        ''' The same holds for every slot property below.
        ''' </summary>
        Public ReadOnly Property Accent1 As DocumentFormat.OpenXml.Drawing.ColorSchemeIndexValues
            Get
                Return If(Source.Accent1 Is Nothing, Nothing, Source.Accent1.Value)
            End Get
        End Property
        Public ReadOnly Property Accent2 As DocumentFormat.OpenXml.Drawing.ColorSchemeIndexValues
            Get
                Return If(Source.Accent2 Is Nothing, Nothing, Source.Accent2.Value)
            End Get
        End Property
        Public ReadOnly Property Accent3 As DocumentFormat.OpenXml.Drawing.ColorSchemeIndexValues
            Get
                Return If(Source.Accent3 Is Nothing, Nothing, Source.Accent3.Value)
            End Get
        End Property
        Public ReadOnly Property Accent4 As DocumentFormat.OpenXml.Drawing.ColorSchemeIndexValues
            Get
                Return If(Source.Accent4 Is Nothing, Nothing, Source.Accent4.Value)
            End Get
        End Property
        Public ReadOnly Property Accent5 As DocumentFormat.OpenXml.Drawing.ColorSchemeIndexValues
            Get
                Return If(Source.Accent5 Is Nothing, Nothing, Source.Accent5.Value)
            End Get
        End Property
        Public ReadOnly Property Accent6 As DocumentFormat.OpenXml.Drawing.ColorSchemeIndexValues
            Get
                Return If(Source.Accent6 Is Nothing, Nothing, Source.Accent6.Value)
            End Get
        End Property
        Public ReadOnly Property Background1 As DocumentFormat.OpenXml.Drawing.ColorSchemeIndexValues
            Get
                Return If(Source.Background1 Is Nothing, Nothing, Source.Background1.Value)
            End Get
        End Property
        Public ReadOnly Property Background2 As DocumentFormat.OpenXml.Drawing.ColorSchemeIndexValues
            Get
                Return If(Source.Background2 Is Nothing, Nothing, Source.Background2.Value)
            End Get
        End Property
        Public ReadOnly Property FollowedHyperlink As DocumentFormat.OpenXml.Drawing.ColorSchemeIndexValues
            Get
                Return If(Source.FollowedHyperlink Is Nothing, Nothing, Source.FollowedHyperlink.Value)
            End Get
        End Property
        Public ReadOnly Property Hyperlink As DocumentFormat.OpenXml.Drawing.ColorSchemeIndexValues
            Get
                Return If(Source.Hyperlink Is Nothing, Nothing, Source.Hyperlink.Value)
            End Get
        End Property
        Public ReadOnly Property Text1 As DocumentFormat.OpenXml.Drawing.ColorSchemeIndexValues
            Get
                Return If(Source.Text1 Is Nothing, Nothing, Source.Text1.Value)
            End Get
        End Property
        Public ReadOnly Property Text2 As DocumentFormat.OpenXml.Drawing.ColorSchemeIndexValues
            Get
                Return If(Source.Text2 Is Nothing, Nothing, Source.Text2.Value)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Gives access to the override color mapping child of a color map override element, building
    ''' its wrapper lazily.
    ''' </summary>
    Public Class ColorMapOverride
        Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.ColorMapOverride)
        ''' <summary>
        ''' Cache for the wrapper; it stays Nothing until the property is first read while the child
        ''' element exists.
        ''' </summary>
        Private _overrideColorMapping As Drawing.OverrideColorMapping

        Public Sub New(document As PresentationDocument,
                       source As DocumentFormat.OpenXml.Presentation.ColorMapOverride)
            MyBase.New(document, source)
        End Sub

        Public ReadOnly Property OverrideColorMapping As Drawing.OverrideColorMapping
            Get
                ' Presence is checked before the cache on every call. If the child element is
                ' later removed, the property returns Nothing. If the child is replaced, the
                ' cached wrapper still points at the old element.
                If Source.OverrideColorMapping Is Nothing Then
                    Return Nothing
                End If
                If _overrideColorMapping Is Nothing Then
                    _overrideColorMapping = New Drawing.OverrideColorMapping(Document, Source.OverrideColorMapping)
                End If
                Return _overrideColorMapping
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Wraps one slide comment. The text is wrapped eagerly, while the position and extension list
    ''' are wrapped lazily on first access.
    ''' </summary>
    Public Class Comment
        Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.Comment)
        ''' <summary>
        ''' Set only in the constructor, so it stays Nothing for a comment with no text element.
        ''' </summary>
        Private ReadOnly _text As Text
        Private _position As Position
        Private _commentExtensionList As CommentExtensionList

        Public Sub New(document As PresentationDocument,
                       source As DocumentFormat.OpenXml.Presentation.Comment)
            MyBase.New(document, source)

            ' Built once here; later changes to the source's Text child are not reflected by the
            ' Text property.
            If source.Text IsNot Nothing Then _text = New Text(document, source.Text)
        End Sub

        Public ReadOnly Property AuthorId As System.UInt32
            Get
                ' Yields 0 when the author id attribute is missing, so 0 also stands for 'no
                ' author recorded'.
                Return If(Source.AuthorId Is Nothing, 0UI, Source.AuthorId.Value)
            End Get
        End Property

        Public ReadOnly Property Text As Text
            Get
                Return _text
            End Get
        End Property

        Public ReadOnly Property Position As Position
            Get
                If Source.Position Is Nothing Then
                    Return Nothing
                End If
                ' Same lazy pattern as the other cached children: the source element is checked
                ' first, and the wrapper is created once and then reused.
                If _position Is Nothing Then
                    _position = New Position(Document, Source.Position)
                End If
                Return _position
            End Get
        End Property

        Public ReadOnly Property Index As System.UInt32
            Get
                ' Missing index attribute reads as 0.
                Return If(Source.Index Is Nothing, 0UI, Source.Index.Value)
            End Get
        End Property

        Public ReadOnly Property CommentExtensionList As CommentExtensionList
            Get
                If Source.CommentExtensionList Is Nothing Then
                    Return Nothing
                End If
                ' The extension list wrapper fills itself with its CommentExtension children when
                ' constructed here, so that walk happens only on first access.
                If _commentExtensionList Is Nothing Then
                    _commentExtensionList = New CommentExtensionList(Document, Source.CommentExtensionList)
                End If
                Return _commentExtensionList
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Wraps one comment extension and exposes its threading info child, which is recognised by
    ''' element type rather than by a property of the source.
    ''' </summary>
    Public Class CommentExtension
        Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.CommentExtension)
        Private _threadingInfo As P15.ThreadingInfo

        Public Sub New(document As PresentationDocument,
                       source As DocumentFormat.OpenXml.Presentation.CommentExtension)
            MyBase.New(document, source)
        End Sub

        Public ReadOnly Property ThreadingInfo As P15.ThreadingInfo
            Get
                ' Counts the ThreadingInfo children of the extension; a count of zero makes the
                ' property return Nothing.
                If (From item In Source.Elements(Of DocumentFormat.OpenXml.Office2013.PowerPoint.ThreadingInfo)()).Count() = 0 Then
                    Return Nothing
                End If
                If _threadingInfo Is Nothing Then
                    ' Only the first ThreadingInfo child is wrapped, even if the extension holds
                    ' several.
                    _threadingInfo = New P15.ThreadingInfo(Document, Source.GetFirstChild(Of DocumentFormat.OpenXml.Office2013.PowerPoint.ThreadingInfo))
                End If
                Return _threadingInfo
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Fills itself in the constructor with one CommentExtension wrapper per direct
    ''' CommentExtension child, in document order. Children of any other type are skipped.
    ''' </summary>
    Public Class CommentExtensionList
        Inherits ListWrapper(Of DocumentFormat.OpenXml.Presentation.CommentExtensionList, CommentExtension)

        Public Sub New(document As PresentationDocument,
                       source As DocumentFormat.OpenXml.Presentation.CommentExtensionList)
            MyBase.New(document, source)
            For Each element In source.Elements(Of DocumentFormat.OpenXml.Presentation.CommentExtension)()
                Add(New CommentExtension(document, element))
            Next
        End Sub
    End Class

    ''' <summary>
    ''' Lists the comments of one slide. The list finds its source element by following the slide's
    ''' part relationships rather than receiving it directly.
    ''' </summary>
    Public Class CommentList
        Inherits ListWrapper(Of DocumentFormat.OpenXml.Presentation.CommentList, Comment)
        Private ReadOnly _slide As Slide

        Public Sub New(document As PresentationDocument,
                       slide As Slide)
            ' The base starts with no source element; Source is assigned only after the whole part
            ' chain below is found to exist.
            MyBase.New(document, Nothing)
            _slide = slide
            ' Each link (slide part, comments part, comment list) may be missing. Any missing link
            ' returns early, leaving an empty list whose Source is Nothing.
            If slide.Source.SlidePart Is Nothing Then
                Return
            End If
            If slide.Source.SlidePart.SlideCommentsPart Is Nothing Then
                Return
            End If
            If slide.Source.SlidePart.SlideCommentsPart.CommentList Is Nothing Then
                Return
            End If
            ' Source must be set before Initialize runs, because Initialize iterates Source.
            Source = slide.Source.SlidePart.SlideCommentsPart.CommentList
            Initialize(document, slide)
        End Sub

        Private Sub Initialize(document As PresentationDocument,
                               slide As Slide)
            ' Guards against a missing source element; the constructor only calls this after
            ' setting Source.
            If Source Is Nothing Then
                Return
            End If
            For Each element In Source
                ' Every direct child of the comment list is cast with DirectCast, so a child that
                ' is not a Comment element would throw InvalidCastException.
                Add(New Comment(document, DirectCast(element, DocumentFormat.OpenXml.Presentation.Comment)))
            Next
        End Sub
    End Class

    ''' <summary>
    ''' Wraps a common behavior element and exposes its time node and target element lazily, each
    ''' cached after the first read.
    ''' </summary>
    Public Class CommonBehavior
        Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.CommonBehavior)
        Private _commonTimeNode As CommonTimeNode
        Private _targetElement As TargetElement

        Public Sub New(document As PresentationDocument,
                       source As DocumentFormat.OpenXml.Presentation.CommonBehavior)
            MyBase.New(document, source)
        End Sub

        Public ReadOnly Property CommonTimeNode As CommonTimeNode
            Get
                ' A missing time node yields Nothing and leaves the cache untouched, so a later
                ' read after the element appears would still build it.
                If Source.CommonTimeNode Is Nothing Then
                    Return Nothing
                End If
                If _commonTimeNode Is Nothing Then
                    _commonTimeNode = New CommonTimeNode(Document, Source.CommonTimeNode)
                End If
                Return _commonTimeNode
            End Get
        End Property

        Public ReadOnly Property TargetElement As TargetElement
            Get
                If Source.TargetElement Is Nothing Then
                    Return Nothing
                End If
                If _targetElement Is Nothing Then
                    _targetElement = New TargetElement(Document, Source.TargetElement)
                End If
                Return _targetElement
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Exposes the volume and mute settings of a media node, read from Source on each access.
    ''' </summary>
    Public Class CommonMediaNode
        Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.CommonMediaNode)

        Public Sub New(document As PresentationDocument,
                       source As DocumentFormat.OpenXml.Presentation.CommonMediaNode)
            MyBase.New(document, source)
        End Sub

        Public ReadOnly Property Volume As Integer
            Get
                ' Missing volume reads as 0, which cannot be told apart from an explicit volume of
                ' 0.
                Return If(Source.Volume Is Nothing, 0, Source.Volume.Value)
            End Get
        End Property

        Public ReadOnly Property Mute As Boolean
            Get
                ' Missing mute attribute reads as False.
                Return If(Source.Mute Is Nothing, False, Source.Mute.Value)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Wraps the common slide data of a slide-like element. It builds the shape tree wrapper
    ''' unconditionally and the background wrapper only when a background element exists.
    ''' </summary>
    Public Class CommonSlideData
        Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.CommonSlideData)
        Private ReadOnly _shapeTree As ShapeTree
        Private ReadOnly _background As Background

        Public Sub New(document As PresentationDocument,
                       source As DocumentFormat.OpenXml.Presentation.CommonSlideData,
                       slideMaster As SlideMaster)
            MyBase.New(document, source)
            ' The shape tree wrapper receives this object rather than the raw element, so it can
            ' read Source and Document from it.
            _shapeTree = New ShapeTree(document, Me)
            If source.Background IsNot Nothing Then
                ' Background is created once here; a background added to the source later is not
                ' picked up.
                _background = New Background(document, source.Background)
            End If
        End Sub

        Public ReadOnly Property Background As Background
            Get
                Return _background
            End Get
        End Property

        Public ReadOnly Property ShapeTree As ShapeTree
            Get
                Return _shapeTree
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Wraps a timing node. Its attributes are read once in the constructor into read-only fields,
    ''' so the properties return that snapshot rather than the live element. Start conditions and
    ''' Animate children are built lazily.
    ''' </summary>
    Public Class CommonTimeNode
        Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.CommonTimeNode)
        Private ReadOnly _childTimeNodeList As ChildTimeNodeList
        Private ReadOnly _duration As System.String
        Private ReadOnly _nodeType As DocumentFormat.OpenXml.Presentation.TimeNodeValues
        Private ReadOnly _fill As DocumentFormat.OpenXml.Presentation.TimeNodeFillValues
        ''' <summary>
        ''' Starts at 0 and keeps it when the preset id attribute is absent; the same applies to the
        ''' preset subtype below.
        ''' </summary>
        Private ReadOnly _presetId As Integer = 0
        Private ReadOnly _presetClass As DocumentFormat.OpenXml.Presentation.TimeNodePresetClassValues
        Private ReadOnly _presetSubtype As Integer = 0
        Private _animateList As IEnumerable(Of Animate)
        Private _startConditionList As StartConditionList


        Public Sub New(document As PresentationDocument,
                       source As DocumentFormat.OpenXml.Presentation.CommonTimeNode)
            MyBase.New(document, source)
            ' The child time node list wrapper is built eagerly in the constructor, not on first
            ' access.
            If source.ChildTimeNodeList IsNot Nothing Then
                _childTimeNodeList = New ChildTimeNodeList(document, source.ChildTimeNodeList)
            End If
            If source.Duration IsNot Nothing Then
                ' Duration is kept as the raw attribute string, without parsing.
                _duration = source.Duration.Value
            End If
            If source.NodeType IsNot Nothing Then
                ' Enum fields left unset keep their type's default value when the attribute is
                ' missing, so a default value does not prove the attribute was present.
                _nodeType = source.NodeType.Value
            End If
            If source.Fill IsNot Nothing Then
                _fill = source.Fill.Value
            End If
            If source.PresetId IsNot Nothing Then
                _presetId = source.PresetId.Value
            End If
            If source.PresetClass IsNot Nothing Then
                _presetClass = source.PresetClass.Value
            End If
            If source.PresetSubtype IsNot Nothing Then
                _presetSubtype = source.PresetSubtype.Value
            End If
        End Sub

        Public ReadOnly Property ChildTimeNodeList As ChildTimeNodeList
            Get
                Return _childTimeNodeList
            End Get
        End Property

        Public ReadOnly Property Duration As String
            Get
                Return _duration
            End Get
        End Property

        Public ReadOnly Property NodeType As DocumentFormat.OpenXml.Presentation.TimeNodeValues
            Get
                Return _nodeType
            End Get
        End Property

        Public ReadOnly Property Fill As DocumentFormat.OpenXml.Presentation.TimeNodeFillValues
            Get
                Return _fill
            End Get
        End Property

        Public ReadOnly Property PresetId As Integer
            Get
                Return _presetId
            End Get
        End Property

        Public ReadOnly Property PresetClass As DocumentFormat.OpenXml.Presentation.TimeNodePresetClassValues
            Get
                Return _presetClass
            End Get
        End Property

        Public ReadOnly Property PresetSubtype As Integer
            Get
                Return _presetSubtype
            End Get
        End Property

        Public ReadOnly Property StartConditionList As StartConditionList
            Get
                ' Only this child is looked up lazily; it follows the same check-then-cache
                ' pattern as the other lazy properties.
                If Source.StartConditionList Is Nothing Then
                    Return Nothing
                End If
                If _startConditionList Is Nothing Then
                    _startConditionList = New StartConditionList(Document, Source.StartConditionList)
                End If
                Return _startConditionList
            End Get
        End Property

        Public ReadOnly Property AnimateList As IEnumerable(Of Animate)
            Get
                ' Returns the list built on an earlier call, so every caller shares the same list
                ' instance.
                If _animateList IsNot Nothing Then
                    Return _animateList
                End If
                If _animateList Is Nothing Then
                    ' Only Animate elements directly in this node's child time node list are listed,
                    ' not those under nested time nodes. The list is built once and reused afterwards.
                    ' When there are no such Animate elements it is empty, never Nothing.
                    _animateList = (From anim In If(Source.ChildTimeNodeList Is Nothing,
                                                    Enumerable.Empty(Of DocumentFormat.OpenXml.Presentation.Animate)(),
                                                    Source.ChildTimeNodeList.Elements(Of DocumentFormat.OpenXml.Presentation.Animate)())).ToList().ConvertAll(
                            Function(anim As DocumentFormat.OpenXml.Presentation.Animate)
                                ' Each Animate element gets its own wrapper bound to this node's
                                ' document.
                                Return New Animate(Document, anim)
                            End Function)
                End If
                Return _animateList
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Captures a trigger condition's delay and event once in the constructor.
    ''' </summary>
    Public Class Condition
        Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.Condition)
        Private ReadOnly _delay As System.String
        Private ReadOnly _event As DocumentFormat.OpenXml.Presentation.TriggerEventValues

        Public Sub New(document As PresentationDocument,
                       source As DocumentFormat.OpenXml.Presentation.Condition)
            MyBase.New(document, source)
            If source.Delay IsNot Nothing Then
                ' Delay is stored as the raw attribute text; it is not parsed into a number or
                ' time span.
                _delay = source.Delay.Value
            End If
            If source.Event IsNot Nothing Then
                ' Left at the enum's default when the event attribute is absent.
                _event = source.Event.Value
            End If
        End Sub

        Public ReadOnly Property Delay As String
            Get
                Return _delay
            End Get
        End Property

        Public ReadOnly Property [Event] As DocumentFormat.OpenXml.Presentation.TriggerEventValues
            Get
                Return _event
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Wraps a content part reference and exposes its relationship id.
    ''' </summary>
    Public Class ContentPart
        Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.ContentPart)
        Private _ink As InkML.Ink

        Public Sub New(document As PresentationDocument,
                       source As DocumentFormat.OpenXml.Presentation.ContentPart)
            MyBase.New(document, source)
        End Sub

        Public ReadOnly Property Id As String
            Get
                ' Nothing when the element has no id attribute.
                Return If(Source.Id Is Nothing, Nothing, Source.Id.Value)
            End Get
        End Property

        Public ReadOnly Property Ink As InkML.Ink
            Get
                If Id Is Nothing Then
                    Return Nothing
                End If
                If _ink Is Nothing Then
                    ' The owning slide is found by walking up the element's ancestors; the result
                    ' is Nothing when the content part is not inside a Slide element.
                    Dim slide As DocumentFormat.OpenXml.Presentation.Slide =
                        Source.Ancestors(Of DocumentFormat.OpenXml.Presentation.Slide)().FirstOrDefault()
                    If slide IsNot Nothing Then
                        For Each part In slide.SlidePart.Parts
                            If String.Equals(Id, part.RelationshipId) Then
                                Exit For
                            End If
                        Next
                    End If
                End If
                Return _ink
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Wraps a custom show. The id and name are captured in the constructor, and the slide list is
    ''' built on first access.
    ''' </summary>
    Public Class CustomShow
        Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.CustomShow)
        ''' <summary>
        ''' Stays 0 when the id attribute is absent.
        ''' </summary>
        Private _id As UInt32 = 0
        Private _name As System.String
        Private _slideIdList As Dictionary(Of String, UInt32)

        Public Sub New(document As PresentationDocument,
                       source As DocumentFormat.OpenXml.Presentation.CustomShow)
            MyBase.New(document, source)
            If source.Id IsNot Nothing Then
                _id = source.Id.Value
            End If
            If source.Name IsNot Nothing Then
                _name = source.Name.Value
            End If
        End Sub

        Public ReadOnly Property Id As UInt32
            Get
                Return _id
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return _name
            End Get
        End Property

        Public ReadOnly Property SlideIdList As Dictionary(Of String, UInt32)
            Get
                ' Built once and cached, so entries added to the show's slide list afterwards are
                ' not reflected.
                If _slideIdList Is Nothing Then
                    _slideIdList = New Dictionary(Of String, UInt32)()
                    ' Source.SlideList must exist; each entry's Id attribute holds a relationship
                    ' id of the presentation part.
                    For Each [item] In Source.SlideList.Elements(Of SlideListEntry)()
                        Dim id As String = item.Id.Value
                        ' The relationship id is matched against the presentation part's child
                        ' parts, and the matching part's URI string is kept. So, despite its name,
                        ' this local holds a part URI, not a relationship id. Each entry must
                        ' match a part, or FirstOrDefault yields Nothing and reading OpenXmlPart
                        ' throws.
                        Dim relationshipId As String =
                            (From p In Document.Document.PresentationPart.Parts
                             Where p.RelationshipId.Equals(id)).FirstOrDefault().OpenXmlPart.Uri.ToString()
                        ' Keyed by part URI, with the value looked up by that same URI in the
                        ' presentation's slide id list. A slide listed twice in one show makes
                        ' Dictionary.Add throw ArgumentException because the keys must be unique.
                        _slideIdList.Add(relationshipId, Document.Presentation.SlideIdList(relationshipId))
                    Next
                End If
                Return _slideIdList
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Lists every custom show of the presentation, or stays empty with Source Nothing when the
    ''' presentation has no custom show list.
    ''' </summary>
    Public Class CustomShowList
        Inherits ListWrapper(Of DocumentFormat.OpenXml.Presentation.CustomShowList, CustomShow)

        Public Sub New(document As PresentationDocument)
            ' Starts with no source element; Source is set only when the presentation actually has
            ' a custom show list.
            MyBase.New(document, Nothing)
            If document.Presentation.Base.CustomShowList Is Nothing Then
                Return
            End If
            Source = document.Presentation.Base.CustomShowList
            Initialize(document)
        End Sub

        Private Sub Initialize(document As PresentationDocument)
            ' Iterates the presentation's custom show list directly, which is the same element
            ' just assigned to Source. Each child is cast with DirectCast, so a non-CustomShow
            ' child would throw InvalidCastException.
            For Each element In document.Presentation.Base.CustomShowList
                Add(New CustomShow(document, DirectCast(element, DocumentFormat.OpenXml.Presentation.CustomShow)))
            Next
        End Sub
    End Class

    ''' <summary>
    ''' Wraps a graphic frame on a slide. Its non-visual properties, transform and graphic are all
    ''' built eagerly in the constructor, and each receives the owning slide.
    ''' </summary>
    Public Class GraphicFrame
        Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.GraphicFrame)
        Private ReadOnly _slide As Slide
        Private ReadOnly _nonVisualGraphicFrameProperties As NonVisualGraphicFrameProperties
        Private ReadOnly _transform As Transform
        Private ReadOnly _graphic As Drawing.Graphic

        Public Sub New(document As PresentationDocument,
                       slide As Slide,
                       source As DocumentFormat.OpenXml.Presentation.GraphicFrame)
            MyBase.New(document, source)
            _slide = slide
            ' Source already refers to the constructor's source argument at this point, because
            ' MyBase.New stored it.
            If Source.NonVisualGraphicFrameProperties IsNot Nothing Then
                _nonVisualGraphicFrameProperties = New NonVisualGraphicFrameProperties(document, slide, Source.NonVisualGraphicFrameProperties)
            End If
            If Source.Transform IsNot Nothing Then
                ' Each child wrapper is created only when its element exists; absent children
                ' leave the field Nothing for good.
                _transform = New Transform(document, slide, Source.Transform)
            End If
            If Source.Graphic IsNot Nothing Then
                _graphic = New Drawing.Graphic(document, slide, Source.Graphic)
            End If
        End Sub

        Public ReadOnly Property NonVisualGraphicFrameProperties As NonVisualGraphicFrameProperties
            Get
                Return _nonVisualGraphicFrameProperties
            End Get
        End Property

        Public ReadOnly Property Transform As Transform
            Get
                Return _transform
            End Get
        End Property

        Public ReadOnly Property Graphic As Drawing.Graphic
            Get
                Return _graphic
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Collects wrappers for the graphic frames of one slide when it is constructed.
    ''' </summary>
    Public Class GraphicFrames
        Inherits VirtualListWrapper(Of GraphicFrame)
        Private ReadOnly _slide As Slide

        Public Sub New(document As PresentationDocument,
                       slide As Slide)
            MyBase.New(document)
            _slide = slide
            Initialize(slide)
        End Sub

        Private Sub Initialize(slide As Slide)
            ' Only direct GraphicFrame children of the slide's shape tree are picked up; frames
            ' nested inside group shapes are not. The slide's common slide data and shape tree
            ' must both exist, otherwise this line throws NullReferenceException.
            For Each element In slide.Source.CommonSlideData.ShapeTree.Elements(Of DocumentFormat.OpenXml.Presentation.GraphicFrame)()
                Add(New GraphicFrame(Document, slide, element))
            Next
        End Sub
    End Class

    ''' <summary>
    ''' Exposes the id and name of a shape's non-visual drawing properties, read from Source on each
    ''' access.
    ''' </summary>
    Public Class NonVisualDrawingProperties
        Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.NonVisualDrawingProperties)

        Public Sub New(document As PresentationDocument,
                       source As DocumentFormat.OpenXml.Presentation.NonVisualDrawingProperties)
            MyBase.New(document, source)
        End Sub

        Public ReadOnly Property Id As UInt32
            Get
                ' A missing id attribute reads as 0.
                Return If(Source.Id Is Nothing, 0UI, Source.Id.Value)
            End Get
        End Property

        Public ReadOnly Property Name As System.String
            Get
                ' A missing name attribute reads as Nothing.
                Return If(Source.Name Is Nothing, Nothing, Source.Name.Value)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Wraps a graphic frame's non-visual properties and keeps the owning slide alongside them.
    ''' </summary>
    Public Class NonVisualGraphicFrameProperties
        Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.NonVisualGraphicFrameProperties)
        Private ReadOnly _slide As Slide

        Public Sub New(document As PresentationDocument,
                       slide As Slide,
                       source As DocumentFormat.OpenXml.Presentation.NonVisualGraphicFrameProperties)
            MyBase.New(document, source)
            _slide = slide
        End Sub
    End Class

    Public Class NonVisualPictureDrawingProperties
        Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.NonVisualPictureDrawingProperties)

        Public Sub New(document As PresentationDocument,
                       source As DocumentFormat.OpenXml.Presentation.NonVisualPictureDrawingProperties)
            MyBase.New(document, source)
        End Sub
    End Class

    ''' <summary>
    ''' Wraps a picture's non-visual properties and builds both child wrappers eagerly, each only
    ''' when its element exists.
    ''' </summary>
    Public Class NonVisualPictureProperties
        Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.NonVisualPictureProperties)
        Private ReadOnly _nonVisualDrawingProperties As NonVisualDrawingProperties
        Private ReadOnly _applicationNonVisualDrawingProperties As ApplicationNonVisualDrawingProperties

        Public Sub New(document As PresentationDocument,
                       source As DocumentFormat.OpenXml.Presentation.NonVisualPictureProperties)
            MyBase.New(document, source)
            If source.NonVisualDrawingProperties IsNot Nothing Then
                _nonVisualDrawingProperties = New NonVisualDrawingProperties(document, source.NonVisualDrawingProperties)
            End If
            If source.ApplicationNonVisualDrawingProperties IsNot Nothing Then
                _applicationNonVisualDrawingProperties = New ApplicationNonVisualDrawingProperties(document, source.ApplicationNonVisualDrawingProperties)
            End If
        End Sub

        Public ReadOnly Property NonVisualDrawingProperties As NonVisualDrawingProperties
            Get
                Return _nonVisualDrawingProperties
            End Get
        End Property

        Public ReadOnly Property ApplicationNonVisualDrawingProperties As ApplicationNonVisualDrawingProperties
            Get
                Return _applicationNonVisualDrawingProperties
            End Get
        End Property
    End Class

    Public Class NonVisualShapeProperties
        Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.NonVisualShapeProperties)
        Private _nonVisualDrawingProperties As NonVisualDrawingProperties

        Public Sub New(document As PresentationDocument,
                       source As DocumentFormat.OpenXml.Presentation.NonVisualShapeProperties)
            MyBase.New(document, source)
        End Sub

        ''' <summary>
        ''' Lazy access to the drawing properties, created on first read and reused afterwards.
        ''' </summary>
        Public ReadOnly Property NonVisualDrawingProperties As NonVisualDrawingProperties
            Get
                If Source.NonVisualDrawingProperties Is Nothing Then
                    Return Nothing
                End If
                If _nonVisualDrawingProperties Is Nothing Then
                    _nonVisualDrawingProperties = New NonVisualDrawingProperties(Document, Source.NonVisualDrawingProperties)
                End If
                Return _nonVisualDrawingProperties
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Wraps a notes slide and builds its shape tree wrapper once in the constructor.
    ''' </summary>
    Public Class NotesSlide
        Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.NotesSlide)
        Private ReadOnly _shapeTree As ShapeTree

        Public Sub New(document As PresentationDocument,
                       notesSlide As DocumentFormat.OpenXml.Presentation.NotesSlide)
            MyBase.New(document, notesSlide)
            ' As with common slide data, the shape tree is handed this wrapper so it can reach
            ' Source and Document.
            _shapeTree = New ShapeTree(document, Me)
        End Sub

        Public ReadOnly Property ShapeTree As ShapeTree
            Get
                Return _shapeTree
            End Get
        End Property

        Private Function GetSlideLayoutSource(slide As DocumentFormat.OpenXml.Presentation.Slide) As DocumentFormat.OpenXml.Presentation.SlideLayout
            Return DirectCast(slide.SlidePart.SlideLayoutPart.RootElement, DocumentFormat.OpenXml.Presentation.SlideLayout)
        End Function
    End Class

    ''' <summary>
    ''' Wraps a parallel time node and eagerly wraps its common time node when one is present.
    ''' </summary>
    Public Class ParallelTimeNode
        Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.ParallelTimeNode)
        Private ReadOnly _commonTimeNode As CommonTimeNode

        Public Sub New(document As PresentationDocument,
                       source As DocumentFormat.OpenXml.Presentation.ParallelTimeNode)
            MyBase.New(document, source)
            If source.CommonTimeNode IsNot Nothing Then
                _commonTimeNode = New CommonTimeNode(document, source.CommonTimeNode)
            End If
        End Sub

        Public ReadOnly Property CommonTimeNode As CommonTimeNode
            Get
                Return _commonTimeNode
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Wraps a pen color and exposes its sRGB hex color child lazily.
    ''' </summary>
    Public Class PenColor
        Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.PenColor)
        Private _srgbColor As Drawing.RgbColorModelHex

        Public Sub New(document As PresentationDocument,
                       source As DocumentFormat.OpenXml.Presentation.PenColor)
            MyBase.New(document, source)
        End Sub

        Public ReadOnly Property SrgbColor As Drawing.RgbColorModelHex
            Get
                ' Source is viewed as ColorType to reach RgbColorModelHex; a missing hex color
                ' yields Nothing.
                If CType(Source, DocumentFormat.OpenXml.Presentation.ColorType).RgbColorModelHex Is Nothing Then
                    Return Nothing
                End If
                If _srgbColor Is Nothing Then
                    _srgbColor = New Drawing.RgbColorModelHex(Document, CType(Source, DocumentFormat.OpenXml.Presentation.ColorType).RgbColorModelHex)
                End If
                Return _srgbColor
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Wraps a picture element. Its non-visual properties, blip fill and shape properties are all
    ''' created on first access and cached.
    ''' </summary>
    Public Class Picture
        Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.Picture)
        Private _nonVisualPictureProperties As NonVisualPictureProperties
        Private _blipFill As BlipFill
        Private _shapeProperties As ShapeProperties

        Public Sub New(document As PresentationDocument,
                       source As DocumentFormat.OpenXml.Presentation.Picture)
            MyBase.New(document, source)
        End Sub

        Public ReadOnly Property NonVisualPictureProperties As NonVisualPictureProperties
            Get
                If Source.NonVisualPictureProperties Is Nothing Then
                    Return Nothing
                End If
                If _nonVisualPictureProperties Is Nothing Then
                    _nonVisualPictureProperties = New NonVisualPictureProperties(Document, Source.NonVisualPictureProperties)
                End If
                Return _nonVisualPictureProperties
            End Get
        End Property

        Public ReadOnly Property BlipFill As BlipFill
            Get
                If Source.BlipFill Is Nothing Then
                    Return Nothing
                End If
                If _blipFill Is Nothing Then
                    _blipFill = New BlipFill(Document, Source.BlipFill)
                End If
                Return _blipFill
            End Get
        End Property

        Public ReadOnly Property ShapeProperties As ShapeProperties
            Get
                If Source.ShapeProperties Is Nothing Then
                    Return Nothing
                End If
                If _shapeProperties Is Nothing Then
                    _shapeProperties = New ShapeProperties(Document, Source.ShapeProperties)
                End If
                Return _shapeProperties
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Exposes the X and Y coordinates of a position element, read from Source on each access.
    ''' </summary>
    Public Class Position
        Inherits Wrapper(Of DocumentFormat.OpenXml.Presentation.Position)

        Public Sub New(document As PresentationDocument,
                       source As DocumentFormat.OpenXml.Presentation.Position)
            MyBase.New(document, source)
        End Sub

        Public ReadOnly Property X As Int64
            Get
                ' Returns -1 when the coordinate is absent, so a missing X can be told apart from
                ' an explicit 0. For example, a position with only y="5" reads as X = -1 and Y =
                ' 5.
                Return If(CType(Source, DocumentFormat.OpenXml.Presentation.Point2DType).X Is Nothing, -1, CType(Source, DocumentFormat.OpenXml.Presentation.Point2DType).X.Value)
            End Get
        End Property

        Public ReadOnly Property Y As Int64
            Get
                Return If(CType(Source, DocumentFormat.OpenXml.Presentation.Point2DType).Y Is Nothing, -1, CType(Source, DocumentFormat.OpenXml.Presentation.Point2DType).Y.Value)
            End Get
        End Property
    End Class


End Namespace
