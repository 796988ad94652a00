' Stand-in for Microsoft Access 2013 (Microsoft.Office.Interop.Access): there is no Office on this machine.
' The "database" is an XML file in the format described in the team plan; every object reads the file as it is at
' the moment it is asked for and every change is written back at once, so editing the file is the learner's work.
Imports System.IO
Imports System.Runtime.InteropServices

Namespace Microsoft.Office.Interop.Access

    Public Enum AcObjectType
        acDefault = -1
        acTable = 0
        acQuery = 1
        acForm = 2
        acReport = 3
        acMacro = 4
        acModule = 5
    End Enum
    Public Enum AcView
        acViewNormal = 0
        acViewDesign = 1
        acViewPreview = 2
        acViewPivotTable = 3
        acViewPivotChart = 4
        acViewReport = 5
        acViewLayout = 6
    End Enum
    Public Enum AcFormView
        acNormal = 0
        acDesign = 1
        acPreview = 2
        acFormDS = 3
        acFormPivotTable = 4
        acFormPivotChart = 5
        acLayout = 6
    End Enum
    Public Enum AcOpenDataMode
        acAdd = 0
        acEdit = 1
        acReadOnly = 2
    End Enum
    Public Enum AcFormOpenDataMode
        acFormPropertySettings = -1
        acFormAdd = 0
        acFormEdit = 1
        acFormReadOnly = 2
    End Enum
    Public Enum AcWindowMode
        acWindowNormal = 0
        acHidden = 1
        acIcon = 2
        acDialog = 3
    End Enum
    Public Enum AcCloseSave
        acSavePrompt = 0
        acSaveYes = 1
        acSaveNo = 2
    End Enum
    Public Enum AcQuitOption
        acQuitPrompt = 0
        acQuitSaveAll = 1
        acQuitSaveNone = 2
    End Enum
    Public Enum AcCommand
        acCmdRelationships = 133
        acCmdNewObjectDesignTable = 409
    End Enum

    ''' <summary>The file behind the open database: its XML as read at one moment, saved back on every change.</summary>
    Friend Class Store
        Public ReadOnly Path As String
        Public ReadOnly Doc As XDocument

        Private Sub New(path As String)
            Me.Path = path
            Using fs As New FileStream(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite Or FileShare.Delete)
                Doc = XDocument.Load(fs)
            End Using
        End Sub

        Public Shared Function Open(path As String) As Store
            Return New Store(path)
        End Function

        Public ReadOnly Property Root As XElement
            Get
                Return Doc.Root
            End Get
        End Property

        ''' <summary>The files of databases open exclusively, each held with read sharing only until it is closed.</summary>
        Private Shared ReadOnly Held As New Dictionary(Of String, FileStream)

        Public Shared Sub Hold(path As String, take As Boolean)
            Dim fs As FileStream = Nothing
            If Held.TryGetValue(path, fs) Then
                fs.Dispose()
                Held.Remove(path)
            End If
            If take Then Held(path) = New FileStream(path, FileMode.Open, FileAccess.Read, FileShare.Read)
        End Sub

        Public Sub Save()
            ' Mono empties a file on FileMode.Create before it finds the file held, so a held file is let go to be written.
            Dim wasHeld = Held.ContainsKey(Path)
            Hold(Path, False)
            Doc.Save(Path)
            If wasHeld Then Hold(Path, True)
        End Sub

        ''' <summary>The child of the root with this element name and Name attribute, or Nothing.</summary>
        Public Function Find(kind As String, name As String) As XElement
            Return Root.Elements(kind).FirstOrDefault(Function(e) CStr(e.@Name) = name)
        End Function

        Public Function OpenEntry(kind As String, name As String) As XElement
            Return Root.Elements("Open").FirstOrDefault(Function(e) e.@Type = kind AndAlso (name Is Nothing OrElse e.@Name = name))
        End Function

        ''' <summary>Records the object as open in the given view (Normal, Design, Layout, Preview).</summary>
        Public Sub MarkOpen(kind As String, name As String, view As String)
            ' Opening again brings it to the front: the active object is the last entry.
            Dim entry = OpenEntry(kind, name)
            If entry Is Nothing Then
                entry = New XElement("Open", New XAttribute("Type", kind))
                If name IsNot Nothing Then entry.SetAttributeValue("Name", name)
            Else
                entry.Remove()
            End If
            Dim last = Root.Elements("Open").LastOrDefault()
            If last Is Nothing Then Root.AddFirst(entry) Else last.AddAfterSelf(entry)
            If view IsNot Nothing Then entry.SetAttributeValue("View", view)
            Save()
        End Sub

        Public Sub MarkClosed(kind As String, name As String)
            Dim entry = OpenEntry(kind, name)
            If entry IsNot Nothing Then
                entry.Remove()
                Save()
            End If
        End Sub

        Public Shared Function NotFound(what As String, number As Integer) As COMException
            ' Access reports automation errors as HRESULT 0x800A0000 + the Access/DAO error number.
            Return New COMException(what, &H800A0000 Or number)
        End Function
    End Class

    ''' <summary>Reading and writing typed values of XML attributes.</summary>
    Friend Module XmlValue
        Public Function Text(e As XElement, name As String) As String
            Dim a = e.Attribute(name)
            Return If(a Is Nothing, "", a.Value)
        End Function

        Public Function Int(e As XElement, name As String) As Integer
            Dim a = e.Attribute(name)
            If a Is Nothing OrElse a.Value = "" Then Return 0
            Return Integer.Parse(a.Value, Globalization.CultureInfo.InvariantCulture)
        End Function

        Public Function Bool(e As XElement, name As String) As Boolean
            Dim a = e.Attribute(name)
            Return a IsNot Nothing AndAlso (a.Value = "True" OrElse a.Value = "-1")
        End Function

        ''' <summary>A stored string as the value Access gives: Boolean for True/False, Integer for a whole number.</summary>
        Public Function Typed(value As String) As Object
            If value = "True" Then Return True
            If value = "False" Then Return False
            Dim i As Integer
            If Integer.TryParse(value, Globalization.NumberStyles.AllowLeadingSign, Globalization.CultureInfo.InvariantCulture, i) Then Return i
            Return value
        End Function

        ''' <summary>Any value as it is stored: invariant culture, booleans True/False, dates yyyy-MM-dd[ HH:mm:ss].</summary>
        Public Function ToText(value As Object) As String
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return ""
            If TypeOf value Is Boolean Then Return If(CBool(value), "True", "False")
            If TypeOf value Is Date Then
                Dim d = CDate(value)
                Return d.ToString(If(d.TimeOfDay = TimeSpan.Zero, "yyyy-MM-dd", "yyyy-MM-dd HH:mm:ss"), Globalization.CultureInfo.InvariantCulture)
            End If
            Return Convert.ToString(value, Globalization.CultureInfo.InvariantCulture)
        End Function

        Public Sub SetValue(e As XElement, name As String, value As Object)
            e.SetAttributeValue(name, ToText(value))
        End Sub
    End Module

    <ComVisible(True), ProgId("Access.Application.15"), Guid("73A4C9C1-D68D-11D0-98BF-00A0C90DC8D9")>
    Public Class Application
        Private Shared _nextHandle As Integer = &H10010
        Private ReadOnly _handle As Integer
        Private _path As String
        Private ReadOnly _commandBars As Microsoft.Office.Core.CommandBars

        Public Sub New()
            _handle = Threading.Interlocked.Add(_nextHandle, 16)
            _commandBars = New Microsoft.Office.Core.CommandBars()
            _commandBars.AccessApplication = Me
        End Sub

        ''' <summary>
        ''' In this stub Visible and UserControl only store the value, whereas Access shows or hides
        ''' its window.
        ''' </summary>
        Public Property Visible As Boolean
        Public Property UserControl As Boolean
        Public Property AutomationSecurity As Microsoft.Office.Core.MsoAutomationSecurity = Microsoft.Office.Core.MsoAutomationSecurity.msoAutomationSecurityLow

        ''' <summary>No window exists; a fixed number per Application stands for its handle.</summary>
        Public ReadOnly Property hWndAccessApp As Integer
            Get
                ' In this stub this is a counter value (0x10020 for the first Application, then
                ' 0x10030, and so on) with no window behind it, unlike Access, whose value is its
                ' real main window handle.
                Return _handle
            End Get
        End Property

        ''' <summary>The open database as its file holds it now. An OpenDatabase element written into it is File > Open:
        ''' it is removed, this database closed and the one it names (a path from this file's folder) opened.</summary>
        Friend Function OpenStore() As Store
            If _path Is Nothing Then Throw Store.NotFound("データベースが開かれていません。", 2467)
            Dim s = Store.Open(_path)
            Dim other = s.Root.Element("OpenDatabase")
            If other Is Nothing Then Return s
            other.Remove()
            s.Save()
            CloseCurrentDatabase()
            OpenCurrentDatabase(System.IO.Path.Combine(System.IO.Path.GetDirectoryName(s.Path), other.@Path), Bool(other, "Exclusive"))
            Return OpenStore()
        End Function

        Friend ReadOnly Property FilePath As String
            Get
                Return _path
            End Get
        End Property

        ''' <summary>
        ''' In this stub bStrPassword is ignored and an open database is replaced without being
        ''' closed, unlike Access, which raises an error when a database is already open.
        ''' </summary>
        Public Sub OpenCurrentDatabase(filepath As String, Optional Exclusive As Boolean = False, Optional bstrPassword As String = "")
            If Not File.Exists(filepath) Then Throw New COMException("ファイルが見つかりません: " & filepath, &H800A03EC)
            _path = System.IO.Path.GetFullPath(filepath)
            Store.Hold(_path, Exclusive)
            CloseAllObjects()
        End Sub

        Public Sub CloseCurrentDatabase()
            If _path Is Nothing Then Return
            CloseAllObjects()
            Store.Hold(_path, False)
            _path = Nothing
        End Sub

        ''' <summary>A database starts, and ends, with no object open.</summary>
        Private Sub CloseAllObjects()
            Dim s = OpenStore()
            If s.Root.Elements("Open").Any() Then
                s.Root.Elements("Open").Remove()
                s.Save()
            End If
        End Sub

        Public Sub Quit(Optional Option_ As AcQuitOption = AcQuitOption.acQuitSaveAll)
            ' In this stub Option_ is ignored and only the database closes, whereas Access itself
            ' exits on Quit.
            CloseCurrentDatabase()
        End Sub

        ''' <summary>The database as the file holds it now; Nothing when no database is open.</summary>
        Public Function CurrentDb() As Dao.Database
            If _path Is Nothing OrElse Not File.Exists(_path) Then Return Nothing
            Return New Dao.Database(OpenStore())
        End Function

        Public ReadOnly Property CurrentProject As CurrentProject
            Get
                Return New CurrentProject(Me)
            End Get
        End Property

        Public ReadOnly Property CurrentData As CurrentData
            Get
                Return New CurrentData(Me)
            End Get
        End Property

        Public ReadOnly Property DoCmd As DoCmd
            Get
                Return New DoCmd(Me)
            End Get
        End Property

        Public ReadOnly Property CommandBars As Microsoft.Office.Core.CommandBars
            Get
                Return _commandBars
            End Get
        End Property

        ''' <summary>The open forms, in the order they were opened.</summary>
        Public ReadOnly Property Forms As Forms
            Get
                Return New Forms(OpenStore(), "Form")
            End Get
        End Property

        Public ReadOnly Property Reports As Reports
            Get
                Return New Reports(OpenStore(), "Report")
            End Get
        End Property

        Public Function GetOption(OptionName As String) As Object
            Dim e = OpenStore().Find("Option", OptionName)
            If e Is Nothing Then Throw Store.NotFound("オプション名が正しくありません: " & OptionName, 2091)
            Return Typed(e.@Value)
        End Function
    End Class

    Public Class DoCmd
        Private ReadOnly _app As Application

        Friend Sub New(app As Application)
            _app = app
        End Sub

        Private Shared Function ViewName(view As Integer) As String
            Select Case view
                Case 1 : Return "Design"
                Case 2 : Return "Preview"
                Case 6 : Return "Layout"
                ' In this stub views 3, 4 and 5 (datasheet form, pivot views, report view) are
                ' recorded as Normal, unlike Access, which opens those views.
                Case Else : Return "Normal"
            End Select
        End Function

        Private Shared ReadOnly Kinds As String() = {"Table", "Query", "Form", "Report"}

        Private Sub OpenObject(kind As String, name As Object, view As Integer)
            Dim s = _app.OpenStore()
            If s.Find(kind, CStr(name)) Is Nothing Then
                Throw Store.NotFound(String.Format("オブジェクト '{0}' が見つかりません。", name), 7874)
            End If
            s.MarkOpen(kind, CStr(name), ViewName(view))
        End Sub

        ''' <summary>
        ''' This stub ignores DataMode, and also the filter, where condition, window mode and open
        ''' arguments of OpenForm and OpenReport, which Access applies.
        ''' </summary>
        Public Sub OpenTable(TableName As Object, Optional View As AcView = AcView.acViewNormal, Optional DataMode As AcOpenDataMode = AcOpenDataMode.acEdit)
            OpenObject("Table", TableName, View)
        End Sub

        Public Sub OpenQuery(QueryName As Object, Optional View As AcView = AcView.acViewNormal, Optional DataMode As AcOpenDataMode = AcOpenDataMode.acEdit)
            OpenObject("Query", QueryName, View)
        End Sub

        Public Sub OpenForm(FormName As Object, Optional View As AcFormView = AcFormView.acNormal, Optional FilterName As Object = Nothing,
                            Optional WhereCondition As Object = Nothing, Optional DataMode As AcFormOpenDataMode = AcFormOpenDataMode.acFormPropertySettings,
                            Optional WindowMode As AcWindowMode = AcWindowMode.acWindowNormal, Optional OpenArgs As Object = Nothing)
            OpenObject("Form", FormName, View)
        End Sub

        Public Sub OpenReport(ReportName As Object, Optional View As AcView = AcView.acViewNormal, Optional FilterName As Object = Nothing,
                              Optional WhereCondition As Object = Nothing, Optional WindowMode As AcWindowMode = AcWindowMode.acWindowNormal,
                              Optional OpenArgs As Object = Nothing)
            OpenObject("Report", ReportName, View)
        End Sub

        ''' <summary>Closes the object; with no type or name, the active (last opened) one.</summary>
        Public Sub Close(Optional ObjectType As AcObjectType = AcObjectType.acDefault, Optional ObjectName As Object = "",
                         Optional Save As AcCloseSave = AcCloseSave.acSavePrompt)
            ' In this stub the Save argument is ignored, so no prompt appears as it would in
            ' Access with acSavePrompt, and a macro or module given by type and name is not
            ' closed.
            Dim s = _app.OpenStore()
            If ObjectType = AcObjectType.acDefault OrElse String.IsNullOrEmpty(CStr(ObjectName)) Then
                Dim last = s.Root.Elements("Open").LastOrDefault(Function(e) e.@Type <> "Relationships")
                If last IsNot Nothing Then s.MarkClosed(last.@Type, last.@Name)
            ElseIf ObjectType >= AcObjectType.acTable AndAlso ObjectType <= AcObjectType.acReport Then
                s.MarkClosed(Kinds(ObjectType), CStr(ObjectName))
            End If
        End Sub

        ''' <summary>The file is written on every change, so saving only checks that the object exists.</summary>
        Public Sub Save(Optional ObjectType As AcObjectType = AcObjectType.acDefault, Optional ObjectName As Object = "")
            ' With acDefault or no name this stub checks and saves nothing, whereas Access saves
            ' the active object.
            If ObjectType >= AcObjectType.acTable AndAlso ObjectType <= AcObjectType.acReport AndAlso Not String.IsNullOrEmpty(CStr(ObjectName)) Then
                If _app.OpenStore().Find(Kinds(ObjectType), CStr(ObjectName)) Is Nothing Then
                    Throw Store.NotFound(String.Format("オブジェクト '{0}' が見つかりません。", ObjectName), 2487)
                End If
            End If
        End Sub

        ''' <summary>
        ''' This is empty in the stub; Access turns its confirmation messages on or off here.
        ''' </summary>
        Public Sub SetWarnings(WarningsOn As Object)
        End Sub

        Public Sub RunCommand(Command As AcCommand)
            ' This stub handles only the Relationships window; acCmdNewObjectDesignTable and any
            ' other command throw here, while Access runs them.
            Select Case Command
                Case AcCommand.acCmdRelationships
                    _app.OpenStore().MarkOpen("Relationships", Nothing, Nothing)
                Case Else
                    Throw New NotSupportedException("このコマンドはスタンドインでは実行できません: " & Command.ToString())
            End Select
        End Sub
    End Class

    Public Class CurrentProject
        Private ReadOnly _app As Application

        Friend Sub New(app As Application)
            _app = app
        End Sub

        Public ReadOnly Property AllForms As AllObjects
            Get
                Return New AllObjects(_app.OpenStore(), "Form")
            End Get
        End Property

        Public ReadOnly Property AllReports As AllObjects
            Get
                Return New AllObjects(_app.OpenStore(), "Report")
            End Get
        End Property

        Public ReadOnly Property FullName As String
            Get
                Return _app.FilePath
            End Get
        End Property

        Public ReadOnly Property Path As String
            Get
                Return System.IO.Path.GetDirectoryName(_app.FilePath)
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return System.IO.Path.GetFileName(_app.FilePath)
            End Get
        End Property
    End Class

    Public Class CurrentData
        Private ReadOnly _app As Application

        Friend Sub New(app As Application)
            _app = app
        End Sub

        Public ReadOnly Property AllTables As AllObjects
            Get
                Return New AllObjects(_app.OpenStore(), "Table")
            End Get
        End Property

        Public ReadOnly Property AllQueries As AllObjects
            Get
                Return New AllObjects(_app.OpenStore(), "Query")
            End Get
        End Property
    End Class

    Public Class AllObjects
        Implements IEnumerable
        Private ReadOnly _items As List(Of AccessObject)

        Friend Sub New(s As Store, kind As String)
            _items = s.Root.Elements(kind).Select(Function(e) New AccessObject(e.@Name, s.OpenEntry(kind, e.@Name) IsNot Nothing)).ToList()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property

        ''' <summary>By 0-based position or by name.</summary>
        Default Public ReadOnly Property Item(var As Object) As AccessObject
            Get
                If TypeOf var Is String Then
                    Dim found = _items.FirstOrDefault(Function(o) o.Name = CStr(var))
                    If found Is Nothing Then Throw Store.NotFound(String.Format("オブジェクト '{0}' が見つかりません。", var), 2467)
                    Return found
                End If
                Return _items(CInt(var))
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _items.GetEnumerator()
        End Function
    End Class

    Public Class AccessObject
        Public ReadOnly Property Name As String
        Public ReadOnly Property IsLoaded As Boolean

        Friend Sub New(name As String, isLoaded As Boolean)
            Me.Name = name
            Me.IsLoaded = isLoaded
        End Sub
    End Class

End Namespace
