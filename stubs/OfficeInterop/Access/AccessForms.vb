' Stand-in for Microsoft Access 2013 forms and reports (Microsoft.Office.Interop.Access): there is no Office on this
' machine. Forms, reports, sections, controls, group levels and printer settings are the <Form>/<Report> elements of
' the database file; every property is read from their attributes and a change is written back to the file at once.
Imports System.Runtime.InteropServices

Namespace Microsoft.Office.Interop.Access

    Public Enum AcSection
        acDetail = 0
        acHeader = 1
        acFooter = 2
        acPageHeader = 3
        acPageFooter = 4
        acGroupLevel1Header = 5
        acGroupLevel1Footer = 6
        acGroupLevel2Header = 7
        acGroupLevel2Footer = 8
    End Enum
    Public Enum AcPrintOrientation
        acPRORPortrait = 1
        acPRORLandscape = 2
    End Enum

    ''' <summary>An element of the database file whose attributes are the object's properties.</summary>
    Public MustInherit Class AccessElement
        Friend ReadOnly Store As Store
        Friend ReadOnly Element As XElement

        Friend Sub New(s As Store, e As XElement)
            Store = s
            Element = e
        End Sub

        Friend Function GetText(name As String) As String
            Return Text(Element, name)
        End Function

        Friend Function GetInt(name As String, Optional defaultValue As Integer = 0) As Integer
            Return If(Element.Attribute(name) Is Nothing, defaultValue, Int(Element, name))
        End Function

        Friend Function GetBool(name As String, Optional defaultValue As Boolean = False) As Boolean
            Return If(Element.Attribute(name) Is Nothing, defaultValue, Bool(Element, name))
        End Function

        Friend Sub SetAttr(name As String, value As Object)
            SetValue(Element, name, value)
            Store.Save()
        End Sub

        Public ReadOnly Property Properties As AccessProperties
            Get
                Return New AccessProperties(Me)
            End Get
        End Property

        Public Property Name As String
            Get
                Return GetText("Name")
            End Get
            Set(value As String)
                SetAttr("Name", value)
            End Set
        End Property
    End Class

    ''' <summary>The property bag of a form, report, section or control: its attributes by name.</summary>
    Public Class AccessProperties
        Private ReadOnly _owner As AccessElement

        Friend Sub New(owner As AccessElement)
            _owner = owner
        End Sub

        Default Public ReadOnly Property Item(Index As Object) As AccessProperty
            Get
                ' Access's Properties collection takes a position as well as a name, but here a
                ' number only becomes a name such as "0". An unknown name also gives a property
                ' object here, where Access raises an error.
                Return New AccessProperty(_owner, CStr(Index))
            End Get
        End Property
    End Class

    Public Class AccessProperty
        Private ReadOnly _owner As AccessElement
        Private Shared ReadOnly TextProperties As String() = {"Name", "Caption", "ControlSource", "RowSource", "RecordSource",
            "Format", "InputMask", "DefaultValue", "ValidationRule", "ValidationText", "StatusBarText", "OrderBy", "Filter", "Picture"}

        Friend Sub New(owner As AccessElement, name As String)
            _owner = owner
            Me.Name = name
        End Sub

        Public ReadOnly Property Name As String

        ''' <summary>The attribute's value; an absent attribute is the empty default.</summary>
        Public Property Value As Object
            Get
                Dim v = _owner.GetText(Name)
                Return If(TextProperties.Contains(Name), v, Typed(v))
            End Get
            Set(value As Object)
                _owner.SetAttr(Name, value)
            End Set
        End Property
    End Class

    ''' <summary>What forms and reports share (a form or report element of the file).</summary>
    Public MustInherit Class FormOrReport
        Inherits AccessElement

        Friend Sub New(s As Store, e As XElement)
            MyBase.New(s, e)
        End Sub

        ''' <summary>All controls of all sections, in order.</summary>
        Public ReadOnly Property Controls As Controls
            Get
                Return New Children(Store, Element.Elements("Section").Elements("Control"))
            End Get
        End Property

        Public ReadOnly Property Section(Index As Object) As Global.Microsoft.Office.Interop.Access.Section
            Get
                ' Access also accepts a section's name here. In this stub a name that isn't
                ' numeric fails CInt with a cast error instead.
                Dim i = CInt(Index)
                Dim e = Element.Elements("Section").FirstOrDefault(Function(x) Int(x, "Index") = i)
                If e Is Nothing Then Throw Store.NotFound("セクション番号が正しくありません: " & i, 2462)
                Return New Global.Microsoft.Office.Interop.Access.Section(Store, e)
            End Get
        End Property

        Public ReadOnly Property Printer As Global.Microsoft.Office.Interop.Access.Printer
            Get
                Dim e = Element.Element("Printer")
                If e Is Nothing Then
                    e = New XElement("Printer")
                    Element.Add(e)
                End If
                Return New Global.Microsoft.Office.Interop.Access.Printer(Store, e)
            End Get
        End Property

        Public Property RecordSource As String
            Get
                Return GetText("RecordSource")
            End Get
            Set(value As String)
                SetAttr("RecordSource", value)
            End Set
        End Property

        Public Property Picture As String
            Get
                Return GetText("Picture")
            End Get
            Set(value As String)
                SetAttr("Picture", value)
            End Set
        End Property

        Public Property OrderBy As String
            Get
                Return GetText("OrderBy")
            End Get
            Set(value As String)
                SetAttr("OrderBy", value)
            End Set
        End Property

        Public Property Caption As String
            Get
                Return GetText("Caption")
            End Get
            Set(value As String)
                SetAttr("Caption", value)
            End Set
        End Property
    End Class

    Public Class Form
        Inherits FormOrReport

        Friend Sub New(s As Store, e As XElement)
            MyBase.New(s, e)
        End Sub

        Default Public ReadOnly Property Item(Index As Object) As Global.Microsoft.Office.Interop.Access.Section
            Get
                ' In Access a form's default member gives a control, as in Me("txtName"). Here it
                ' gives a section, so a control name fails the CInt in Section.
                Return Section(Index)
            End Get
        End Property

        Public Property RecordsetType As Integer
            Get
                Return GetInt("RecordsetType")
            End Get
            Set(value As Integer)
                SetAttr("RecordsetType", value)
            End Set
        End Property

        Public Property FetchDefaults As Boolean
            Get
                Return GetBool("FetchDefaults", True)
            End Get
            Set(value As Boolean)
                SetAttr("FetchDefaults", value)
            End Set
        End Property
    End Class

    Public Class Report
        Inherits FormOrReport

        Friend Sub New(s As Store, e As XElement)
            MyBase.New(s, e)
        End Sub

        ''' <summary>The group level at this 0-based position; an error when the report has no such level.</summary>
        Public ReadOnly Property GroupLevel(Index As Integer) As Global.Microsoft.Office.Interop.Access.GroupLevel
            Get
                Dim levels = Element.Elements("GroupLevel").ToList()
                If Index < 0 OrElse Index >= levels.Count Then Throw Store.NotFound("グループレベル番号が正しくありません: " & Index, 2464)
                Return New Global.Microsoft.Office.Interop.Access.GroupLevel(Store, levels(Index))
            End Get
        End Property

    End Class

    ''' <summary>The open forms (or reports) of the file, in the order they were opened.</summary>
    Public Class Forms
        Implements IEnumerable
        Private ReadOnly _items As List(Of FormOrReport)
        Private ReadOnly _kind As String

        Friend Sub New(s As Store, kind As String)
            _kind = kind
            _items = New List(Of FormOrReport)
            For Each entry In s.Root.Elements("Open").Where(Function(x) x.@Type = kind).ToList()
                Dim e = s.Find(kind, entry.@Name)
                If e Is Nothing Then Continue For
                _items.Add(If(kind = "Form", DirectCast(New Form(s, e), FormOrReport), New Report(s, e)))
            Next
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property

        Friend Function Find(index As Object) As FormOrReport
            If TypeOf index Is String Then
                Dim found = _items.FirstOrDefault(Function(f) f.Name = CStr(index))
                If found Is Nothing Then Throw Store.NotFound(String.Format("'{0}' は開いていないか、存在しません。", index), If(_kind = "Form", 2450, 2451))
                Return found
            End If
            Return _items(CInt(index))
        End Function

        Default Public ReadOnly Property Item(Index As Object) As Form
            Get
                Return DirectCast(Find(Index), Form)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _items.GetEnumerator()
        End Function
    End Class

    Public Class Reports
        Inherits Forms

        Friend Sub New(s As Store, kind As String)
            MyBase.New(s, kind)
        End Sub

        Default Public Shadows ReadOnly Property Item(Index As Object) As Report
            Get
                Return DirectCast(Find(Index), Report)
            End Get
        End Property
    End Class

    Public Class Section
        Inherits AccessElement

        Friend Sub New(s As Store, e As XElement)
            MyBase.New(s, e)
        End Sub

        Public ReadOnly Property Controls As Children
            Get
                Return New Children(Store, Element.Elements("Control"))
            End Get
        End Property

        Public Property Height As Integer
            Get
                Return GetInt("Height")
            End Get
            Set(value As Integer)
                SetAttr("Height", value)
            End Set
        End Property

        Public Property BackColor As Integer
            Get
                Return GetInt("BackColor", 16777215)
            End Get
            Set(value As Integer)
                SetAttr("BackColor", value)
            End Set
        End Property

        Public Property AlternateBackColor As Integer
            Get
                Return GetInt("AlternateBackColor", 16777215)
            End Get
            Set(value As Integer)
                SetAttr("AlternateBackColor", value)
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return GetBool("Visible", True)
            End Get
            Set(value As Boolean)
                SetAttr("Visible", value)
            End Set
        End Property
    End Class

    Public Class Controls
        Implements IEnumerable
        Protected ReadOnly _items As List(Of Control)

        Friend Sub New(s As Store, elements As IEnumerable(Of XElement))
            _items = elements.Select(Function(e) Control.Create(s, e)).ToList()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property

        ''' <summary>By 0-based position or by name.</summary>
        Default Public ReadOnly Property Item(Index As Object) As Control
            Get
                If TypeOf Index Is String Then
                    Dim found = _items.FirstOrDefault(Function(c) c.Name = CStr(Index))
                    If found Is Nothing Then Throw Store.NotFound(String.Format("コントロール '{0}' が見つかりません。", Index), 2465)
                    Return found
                End If
                Return _items(CInt(Index))
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _items.GetEnumerator()
        End Function
    End Class

    ''' <summary>The controls of a section (Access's Children); every control collection here is one.</summary>
    Public Class Children
        Inherits Controls

        Friend Sub New(s As Store, elements As IEnumerable(Of XElement))
            MyBase.New(s, elements)
        End Sub
    End Class

    Public Class Control
        Inherits AccessElement

        Friend Sub New(s As Store, e As XElement)
            MyBase.New(s, e)
        End Sub

        ''' <summary>A control of the class its Type attribute names.</summary>
        Friend Shared Function Create(s As Store, e As XElement) As Control
            Select Case e.@Type
                Case "Label" : Return New Label(s, e)
                Case "TextBox" : Return New TextBox(s, e)
                Case "ComboBox" : Return New ComboBox(s, e)
                Case "ListBox" : Return New ListBox(s, e)
                Case "CheckBox" : Return New CheckBox(s, e)
                Case "SubForm" : Return New SubForm(s, e)
                Case "Image" : Return New Image(s, e)
                Case "Line" : Return New Line(s, e)
                Case "Rectangle" : Return New Rectangle(s, e)
                Case "NavigationControl" : Return New NavigationControl(s, e)
                Case "NavigationButton" : Return New NavigationButton(s, e)
                Case Else : Return New Control(s, e)
            End Select
        End Function

        ''' <summary>The index (AcSection) of the section holding the control.</summary>
        Public ReadOnly Property Section As Integer
            Get
                Return Int(Element.Parent, "Index")
            End Get
        End Property

        ''' <summary>The control a label is attached to (its Parent attribute), else the section.</summary>
        Public ReadOnly Property Parent As Object
            Get
                Dim p = GetText("Parent")
                ' Access gives the containing form or report as the Parent of a control that isn't
                ' attached to another control. This stub gives the section element instead.
                If p = "" Then Return New Global.Microsoft.Office.Interop.Access.Section(Store, Element.Parent)
                Return Create(Store, Element.Parent.Parent.Elements("Section").Elements("Control").First(Function(c) c.@Name = p))
            End Get
        End Property

        ''' <summary>No window exists: focus has no visible effect.</summary>
        Public Sub SetFocus()
        End Sub

        Public Property Caption As String
            Get
                Return GetText("Caption")
            End Get
            Set(value As String)
                SetAttr("Caption", value)
            End Set
        End Property

        Public Property ControlSource As String
            Get
                Return GetText("ControlSource")
            End Get
            Set(value As String)
                SetAttr("ControlSource", value)
            End Set
        End Property

        Public Property Picture As String
            Get
                Return GetText("Picture")
            End Get
            Set(value As String)
                SetAttr("Picture", value)
            End Set
        End Property

        Public Property Top As Integer
            Get
                Return GetInt("Top")
            End Get
            Set(value As Integer)
                SetAttr("Top", value)
            End Set
        End Property

        Public Property Left As Integer
            Get
                Return GetInt("Left")
            End Get
            Set(value As Integer)
                SetAttr("Left", value)
            End Set
        End Property

        Public Property Width As Integer
            Get
                Return GetInt("Width")
            End Get
            Set(value As Integer)
                SetAttr("Width", value)
            End Set
        End Property

        Public Property Height As Integer
            Get
                Return GetInt("Height")
            End Get
            Set(value As Integer)
                SetAttr("Height", value)
            End Set
        End Property

        Public Property ForeColor As Integer
            Get
                Return GetInt("ForeColor")
            End Get
            Set(value As Integer)
                SetAttr("ForeColor", value)
            End Set
        End Property

        Public Property BackColor As Integer
            Get
                Return GetInt("BackColor", 16777215)
            End Get
            Set(value As Integer)
                SetAttr("BackColor", value)
            End Set
        End Property

        Public Property BackStyle As Integer
            Get
                Return GetInt("BackStyle")
            End Get
            Set(value As Integer)
                SetAttr("BackStyle", value)
            End Set
        End Property

        Public Property BorderColor As Integer
            Get
                Return GetInt("BorderColor")
            End Get
            Set(value As Integer)
                SetAttr("BorderColor", value)
            End Set
        End Property

        Public Property BorderStyle As Integer
            Get
                Return GetInt("BorderStyle")
            End Get
            Set(value As Integer)
                SetAttr("BorderStyle", value)
            End Set
        End Property

        Public Property BorderWidth As Integer
            Get
                Return GetInt("BorderWidth")
            End Get
            Set(value As Integer)
                SetAttr("BorderWidth", value)
            End Set
        End Property

        Public Property SpecialEffect As Integer
            Get
                Return GetInt("SpecialEffect")
            End Get
            Set(value As Integer)
                SetAttr("SpecialEffect", value)
            End Set
        End Property

        Public Property TabIndex As Integer
            Get
                Return GetInt("TabIndex")
            End Get
            Set(value As Integer)
                SetAttr("TabIndex", value)
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return GetBool("Visible", True)
            End Get
            Set(value As Boolean)
                SetAttr("Visible", value)
            End Set
        End Property
    End Class

    Public Class Label : Inherits Control
        Friend Sub New(s As Store, e As XElement)
            MyBase.New(s, e)
        End Sub
    End Class
    Public Class TextBox : Inherits Control
        Friend Sub New(s As Store, e As XElement)
            MyBase.New(s, e)
        End Sub
    End Class
    Public Class ComboBox : Inherits Control
        Friend Sub New(s As Store, e As XElement)
            MyBase.New(s, e)
        End Sub
    End Class
    Public Class ListBox : Inherits Control
        Friend Sub New(s As Store, e As XElement)
            MyBase.New(s, e)
        End Sub
    End Class
    Public Class CheckBox : Inherits Control
        Friend Sub New(s As Store, e As XElement)
            MyBase.New(s, e)
        End Sub
    End Class
    Public Class Image : Inherits Control
        Friend Sub New(s As Store, e As XElement)
            MyBase.New(s, e)
        End Sub
    End Class
    Public Class Line : Inherits Control
        Friend Sub New(s As Store, e As XElement)
            MyBase.New(s, e)
        End Sub
    End Class
    Public Class Rectangle : Inherits Control
        Friend Sub New(s As Store, e As XElement)
            MyBase.New(s, e)
        End Sub
    End Class
    Public Class NavigationControl : Inherits Control
        Friend Sub New(s As Store, e As XElement)
            MyBase.New(s, e)
        End Sub
    End Class
    Public Class NavigationButton : Inherits Control
        Friend Sub New(s As Store, e As XElement)
            MyBase.New(s, e)
        End Sub
    End Class

    ''' <summary>A subform control: SourceObject names the form (of the same file) shown in it.</summary>
    Public Class SubForm
        Inherits Control

        Friend Sub New(s As Store, e As XElement)
            MyBase.New(s, e)
        End Sub

        Public Property SourceObject As String
            Get
                Return GetText("SourceObject")
            End Get
            Set(value As String)
                SetAttr("SourceObject", value)
            End Set
        End Property

        Public ReadOnly Property Form As Form
            Get
                Dim source = SourceObject
                If source.StartsWith("Form.") Then source = source.Substring(5)
                Dim e = Store.Find("Form", source)
                If e Is Nothing Then Throw Store.NotFound("サブフォームのソースオブジェクトがありません: " & SourceObject, 2467)
                Return New Form(Store, e)
            End Get
        End Property

        ''' <summary>The controls of the form shown in the subform.</summary>
        Public ReadOnly Property Controls As Controls
            Get
                Return Form.Controls
            End Get
        End Property

        Public Property LinkChildFields As String
            Get
                Return GetText("LinkChildFields")
            End Get
            Set(value As String)
                SetAttr("LinkChildFields", value)
            End Set
        End Property

        Public Property LinkMasterFields As String
            Get
                Return GetText("LinkMasterFields")
            End Get
            Set(value As String)
                SetAttr("LinkMasterFields", value)
            End Set
        End Property
    End Class

    Public Class GroupLevel
        Inherits AccessElement

        Friend Sub New(s As Store, e As XElement)
            MyBase.New(s, e)
        End Sub

        Public Property ControlSource As String
            Get
                Return GetText("ControlSource")
            End Get
            Set(value As String)
                SetAttr("ControlSource", value)
            End Set
        End Property

        ''' <summary>False is ascending, True descending.</summary>
        Public Property SortOrder As Boolean
            Get
                Return GetBool("SortOrder")
            End Get
            Set(value As Boolean)
                SetAttr("SortOrder", value)
            End Set
        End Property
    End Class

    ''' <summary>Page setup of a form or report; absent attributes are Access's defaults (portrait, A4, 1 inch margins).</summary>
    Public Class Printer
        Inherits AccessElement

        Friend Sub New(s As Store, e As XElement)
            MyBase.New(s, e)
        End Sub

        Public Property Orientation As AcPrintOrientation
            Get
                Return CType(GetInt("Orientation", 1), AcPrintOrientation)
            End Get
            Set(value As AcPrintOrientation)
                SetAttr("Orientation", CInt(value))
            End Set
        End Property

        Public Property PaperSize As Integer
            Get
                Return GetInt("PaperSize", 9)
            End Get
            Set(value As Integer)
                SetAttr("PaperSize", value)
            End Set
        End Property

        Public Property TopMargin As Integer
            Get
                Return GetInt("TopMargin", 1440)
            End Get
            Set(value As Integer)
                SetAttr("TopMargin", value)
            End Set
        End Property

        Public Property BottomMargin As Integer
            Get
                Return GetInt("BottomMargin", 1440)
            End Get
            Set(value As Integer)
                SetAttr("BottomMargin", value)
            End Set
        End Property

        Public Property LeftMargin As Integer
            Get
                Return GetInt("LeftMargin", 1440)
            End Get
            Set(value As Integer)
                SetAttr("LeftMargin", value)
            End Set
        End Property

        Public Property RightMargin As Integer
            Get
                Return GetInt("RightMargin", 1440)
            End Get
            Set(value As Integer)
                SetAttr("RightMargin", value)
            End Set
        End Property

        Public Property DataOnly As Boolean
            Get
                Return GetBool("DataOnly")
            End Get
            Set(value As Boolean)
                SetAttr("DataOnly", value)
            End Set
        End Property
    End Class

End Namespace
