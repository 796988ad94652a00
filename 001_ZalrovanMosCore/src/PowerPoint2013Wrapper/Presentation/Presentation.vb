' Exposes presentation-level settings of a wrapped document. It reads everything through the
' parent document's presentation part each time Base is used. The slide and slide master id lists
' are built once into dictionaries. Each dictionary is keyed by the part URI that each
' relationship id resolves to. Custom shows, table styles and presentation properties are wrapped
' lazily and cached on first read. Table styles and presentation properties return Nothing,
' without caching, while their part or root element is absent, so a later read can still find a
' part added in between.
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Drawing
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Presentation
Imports Zalrovan.Mos.Core.PowerPoint2013Wrapper
Imports Zalrovan.Mos.Core.PowerPoint2013Wrapper.Drawing


Namespace PowerPoint2013Wrapper.Presentation
    Public Class Presentation
        Private ReadOnly _parent As PresentationDocument
        Private _slideIdList As Dictionary(Of String, UInt32)
        Private _slideMasterIdList As Dictionary(Of String, UInt32)
        Private _customShowList As CustomShowList
        Private _tableStyleList As Drawing.TableStyleList
        Private _presentationProperties As PresentationProperties

        ''' <summary>
        ''' Not cached: every access goes back through the parent document, so the other properties
        ''' use whatever presentation part it holds at that moment.
        ''' </summary>
        Public ReadOnly Property Base As DocumentFormat.OpenXml.Presentation.Presentation
            Get
                Return _parent.Document.PresentationPart.Presentation
            End Get
        End Property
        
        ''' <summary>
        ''' An absent attribute reads as False rather than Nothing.
        ''' </summary>
        Public ReadOnly Property RemovePersonalInfoOnSave As Boolean
            Get
                If Base.RemovePersonalInfoOnSave Is Nothing Then Return False
                Return Base.RemovePersonalInfoOnSave.Value
            End Get
        End Property

        ''' <summary>
        ''' Built on the first read and never rebuilt, so slide masters added or removed afterwards
        ''' don't appear. Each sldMasterId's relationship id is matched against the presentation
        ''' part's child parts to find that part's URI. For example, an entry with id 7 whose
        ''' relationship targets /ppt/slideMasters/slideMaster1.xml becomes key
        ''' "/ppt/slideMasters/slideMaster1.xml" with value 7.
        ''' </summary>
        Public ReadOnly Property SlideMasterIdList As Dictionary(Of String, UInt32)
            Get
                If _slideMasterIdList Is Nothing Then
                    _slideMasterIdList = New Dictionary(Of String, UInt32)
                    For Each id In Base.SlideMasterIdList.Elements(Of DocumentFormat.OpenXml.Presentation.SlideMasterId)()
                        Dim relId = id.RelationshipId.Value
                        Dim uri = (From p In _parent.Document.PresentationPart.Parts
                                       Where p.RelationshipId.Equals(relId)
                                       Select p).FirstOrDefault.OpenXmlPart.Uri
                        ' Dictionary.Add throws if two entries resolve to the same part URI.
                        _slideMasterIdList.Add(uri.ToString, id.Id.Value)
                    Next
                End If
                Return _slideMasterIdList
            End Get
        End Property

        ''' <summary>
        ''' Uses the same resolution as SlideMasterIdList, but a presentation without an sldIdLst
        ''' yields an empty dictionary, which is cached just like a filled one.
        ''' </summary>
        Public ReadOnly Property SlideIdList As Dictionary(Of String, UInt32)
            Get
                If _slideIdList Is Nothing Then
                    _slideIdList = New Dictionary(Of String, UInt32)
                    ' Returning here leaves the empty dictionary in the field, so later reads skip
                    ' the lookup entirely.
                    If Base.SlideIdList Is Nothing Then Return _slideIdList
                    For Each id In Base.SlideIdList.Elements(Of DocumentFormat.OpenXml.Presentation.SlideId)()
                        Dim relId = id.RelationshipId.Value
                        Dim uri = (From p In _parent.Document.PresentationPart.Parts
                                       Where p.RelationshipId.Equals(relId)
                                       Select p).FirstOrDefault.OpenXmlPart.Uri
                        _slideIdList.Add(uri.ToString, id.Id.Value)
                    Next
                End If
                Return _slideIdList
            End Get
        End Property

        ''' <summary>
        ''' No presence check: the wrapper is built from the parent document alone on first read and
        ''' reused afterwards.
        ''' </summary>
        Public ReadOnly Property CustomShowList As CustomShowList
            Get
                If _customShowList Is Nothing Then
                    _customShowList = New CustomShowList(_parent)
                End If
                Return _customShowList
            End Get
        End Property

        Public ReadOnly Property EmbeddedFontList As DocumentFormat.OpenXml.Presentation.EmbeddedFontList
            Get
                Return Base.EmbeddedFontList
            End Get
        End Property

        Public ReadOnly Property ExtensionList As DocumentFormat.OpenXml.Presentation.PresentationExtensionList
            Get
                Return Base.PresentationExtensionList
            End Get
        End Property

        Public ReadOnly Property TableStyleList As Drawing.TableStyleList
            Get
                If _tableStyleList Is Nothing Then
                    ' These checks run only until a wrapper exists; after that the cached wrapper
                    ' is returned even if the part is later removed.
                    If _parent.Document.PresentationPart.TableStylesPart Is Nothing Then Return Nothing
                    If _parent.Document.PresentationPart.TableStylesPart.TableStyleList Is Nothing Then Return Nothing
                    _tableStyleList = New Drawing.TableStyleList(_parent, _parent.Document.PresentationPart.TableStylesPart.TableStyleList)
                End If
                Return _tableStyleList
            End Get
        End Property

        Public ReadOnly Property PresentationProperties As PresentationProperties
            Get
                If _presentationProperties Is Nothing Then
                    ' Same pattern as TableStyleList: Nothing is returned uncached while the part
                    ' or its root element is missing.
                    If _parent.Document.PresentationPart.PresentationPropertiesPart Is Nothing Then Return Nothing
                    If _parent.Document.PresentationPart.PresentationPropertiesPart.PresentationProperties Is Nothing Then Return Nothing
                    _presentationProperties = New PresentationProperties(_parent, _parent.Document.PresentationPart.PresentationPropertiesPart.PresentationProperties)
                End If
                Return _presentationProperties
            End Get
        End Property

        Public Sub New(parent As PresentationDocument)
            _parent = parent
        End Sub
    End Class
End Namespace
