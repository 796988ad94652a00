' Stand-in for DAO as Access 2013 exposes it (Microsoft.Office.Interop.Access.Dao): there is no Office on this machine.
' A Database is the database file read at the moment CurrentDb() was called (XML, see the team plan); TableDefs,
' Fields, Indexes, QueryDefs, Relations and Properties are its elements, and every change is saved to the file at once.
Imports System.Globalization
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop.Access

Namespace Microsoft.Office.Interop.Access.Dao

    Public Enum DataTypeEnum
        dbBoolean = 1
        dbByte = 2
        dbInteger = 3
        dbLong = 4
        dbCurrency = 5
        dbSingle = 6
        dbDouble = 7
        dbDate = 8
        dbBinary = 9
        dbText = 10
        dbLongBinary = 11
        dbMemo = 12
        dbGUID = 15
    End Enum
    Public Enum FieldAttributeEnum
        dbFixedField = 1
        dbVariableField = 2
        dbAutoIncrField = 16
        dbUpdatableField = 32
    End Enum
    Public Enum RecordsetTypeEnum
        dbOpenTable = 1
        dbOpenDynaset = 2
        dbOpenSnapshot = 4
        dbOpenForwardOnly = 8
    End Enum
    Public Enum RecordsetOptionEnum
        dbDenyWrite = 1
        dbReadOnly = 4
        dbAppendOnly = 8
    End Enum
    Public Enum RelationAttributeEnum
        dbRelationUnique = 1
        dbRelationDontEnforce = 2
        dbRelationUpdateCascade = 256
        dbRelationDeleteCascade = 4096
    End Enum

    ''' <summary>An element of the database file standing for one DAO object.</summary>
    Public MustInherit Class DaoObject
        Friend ReadOnly Store As Store
        Friend ReadOnly Element As XElement

        Friend Sub New(s As Store, e As XElement)
            Store = s
            Element = e
        End Sub

        Friend Sub SetAttr(name As String, value As Object)
            SetValue(Element, name, value)
            Store.Save()
        End Sub

        Public Property Name As String
            Get
                Return Text(Element, "Name")
            End Get
            Set(value As String)
                SetAttr("Name", value)
            End Set
        End Property

        Public ReadOnly Property Properties As Properties
            Get
                Return New Properties(Store, Element)
            End Get
        End Property
    End Class

    ''' <summary>A collection of DAO objects: by 0-based position or by name, and For Each.</summary>
    Public MustInherit Class DaoCollection(Of T As DaoObject)
        Implements IEnumerable
        Friend ReadOnly Store As Store
        Friend ReadOnly Items As List(Of T)
        Private ReadOnly _notFound As Integer

        Friend Sub New(s As Store, items As IEnumerable(Of T), notFound As Integer)
            Store = s
            Me.Items = items.ToList()
            _notFound = notFound
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Object) As T
            Get
                If TypeOf Index Is String Then
                    Dim found = Items.FirstOrDefault(Function(x) String.Equals(x.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                    If found Is Nothing Then Throw Store.NotFound("コレクションに項目が見つかりません: " & CStr(Index), _notFound)
                    Return found
                End If
                Dim i = CInt(Index)
                If i < 0 OrElse i >= Items.Count Then Throw Store.NotFound("コレクションに項目が見つかりません: " & i, 3265)
                Return Items(i)
            End Get
        End Property

        ''' <summary>Removes the named object from the file.</summary>
        Public Sub Delete(Name As String)
            Dim x = Item(Name)
            x.Element.Remove()
            Items.Remove(x)
            Store.Save()
        End Sub

        ''' <summary>
        ''' Does nothing in this stub, unlike DAO, where Refresh rereads the collection from the
        ''' database; here each read of a collection property builds a fresh list from the file
        ''' instead, so a collection already held keeps the items it had.
        ''' </summary>
        Public Sub Refresh()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class Database
        Inherits DaoObject

        Friend Sub New(s As Store)
            MyBase.New(s, s.Root)
        End Sub

        ''' <summary>The full path of the database file.</summary>
        Public Shadows ReadOnly Property Name As String
            Get
                Return Store.Path
            End Get
        End Property

        Public ReadOnly Property Updatable As Boolean
            Get
                Return Not New FileInfo(Store.Path).IsReadOnly
            End Get
        End Property

        ''' <summary>Only the Application holds its file (while open exclusively), so closing has nothing to release.</summary>
        Public Sub Close()
        End Sub

        Public ReadOnly Property TableDefs As TableDefs
            Get
                Return New TableDefs(Store, Element.Elements("Table").Select(Function(e) New TableDef(Store, e)))
            End Get
        End Property

        Public ReadOnly Property QueryDefs As QueryDefs
            Get
                Return New QueryDefs(Store, Element.Elements("Query").Select(Function(e) New QueryDef(Store, e)))
            End Get
        End Property

        Public ReadOnly Property Relations As Relations
            Get
                Return New Relations(Store, Element.Elements("Relation").Select(Function(e) New Relation(Store, e)))
            End Get
        End Property

        ''' <summary>A recordset over the rows of a table.</summary>
        Public Function OpenRecordset(Name As String, Optional Type As Object = Nothing, Optional Options As Object = Nothing, Optional LockEdit As Object = Nothing) As Recordset
            ' Type, Options and LockEdit are ignored in this stub, unlike DAO, which opens a
            ' table-type, dynaset or snapshot recordset as Type asks and honours the read-only and
            ' locking options.
            Dim e = Store.Find("Table", Name)
            If e Is Nothing Then Throw Store.NotFound("入力テーブル '" & Name & "' が見つかりません。", 3078)
            Return New Recordset(Store, e)
        End Function
    End Class

    Public Class TableDefs
        Inherits DaoCollection(Of TableDef)
        Friend Sub New(s As Store, items As IEnumerable(Of TableDef))
            MyBase.New(s, items, 3265)
        End Sub
    End Class

    Public Class TableDef
        Inherits DaoObject

        Friend Sub New(s As Store, e As XElement)
            MyBase.New(s, e)
        End Sub

        Public ReadOnly Property Fields As Fields
            Get
                Return New Fields(Store, Element.Elements("Field").Select(Function(e) New Field(Store, e)))
            End Get
        End Property

        Public ReadOnly Property Indexes As Indexes
            Get
                Return New Indexes(Store, Element.Elements("Index").Select(Function(e) New Index(Store, e)))
            End Get
        End Property

        Public ReadOnly Property RecordCount As Integer
            Get
                Return Element.Elements("Row").Count()
            End Get
        End Property

        Public Property Connect As String
            Get
                Return Text(Element, "Connect")
            End Get
            Set(value As String)
                SetAttr("Connect", value)
            End Set
        End Property

        Public Property Attributes As Integer
            Get
                Return Int(Element, "Attributes")
            End Get
            Set(value As Integer)
                SetAttr("Attributes", value)
            End Set
        End Property

        Public Function OpenRecordset(Optional Type As Object = Nothing, Optional Options As Object = Nothing) As Recordset
            ' Type and Options are ignored here too, unlike DAO, where they choose the kind of
            ' recordset and its options.
            Return New Recordset(Store, Element)
        End Function
    End Class

    Public Class Fields
        Inherits DaoCollection(Of Field)
        Friend Sub New(s As Store, items As IEnumerable(Of Field))
            MyBase.New(s, items, 3265)
        End Sub
    End Class

    Public Class Field
        Inherits DaoObject
        Private ReadOnly _recordset As Recordset
        Private ReadOnly _ordinal As Integer

        Friend Sub New(s As Store, e As XElement, Optional recordset As Recordset = Nothing, Optional ordinal As Integer = 0)
            MyBase.New(s, e)
            _recordset = recordset
            _ordinal = ordinal
        End Sub

        Public Property Type As Integer
            Get
                Return Int(Element, "Type")
            End Get
            Set(value As Integer)
                SetAttr("Type", value)
            End Set
        End Property

        Public Property Size As Integer
            Get
                Return Int(Element, "Size")
            End Get
            Set(value As Integer)
                SetAttr("Size", value)
            End Set
        End Property

        Public Property Attributes As Integer
            Get
                Return Int(Element, "Attributes")
            End Get
            Set(value As Integer)
                SetAttr("Attributes", value)
            End Set
        End Property

        Public Property Required As Boolean
            Get
                Return Bool(Element, "Required")
            End Get
            Set(value As Boolean)
                SetAttr("Required", value)
            End Set
        End Property

        Public Property AllowZeroLength As Boolean
            Get
                Return Bool(Element, "AllowZeroLength")
            End Get
            Set(value As Boolean)
                SetAttr("AllowZeroLength", value)
            End Set
        End Property

        Public Property DefaultValue As Object
            Get
                Return Text(Element, "DefaultValue")
            End Get
            Set(value As Object)
                SetAttr("DefaultValue", value)
            End Set
        End Property

        Public Property ValidationRule As String
            Get
                Return Text(Element, "ValidationRule")
            End Get
            Set(value As String)
                SetAttr("ValidationRule", value)
            End Set
        End Property

        Public Property ValidationText As String
            Get
                Return Text(Element, "ValidationText")
            End Get
            Set(value As String)
                SetAttr("ValidationText", value)
            End Set
        End Property

        ''' <summary>Query fields: the table and field the column comes from ("" for an expression).</summary>
        Public ReadOnly Property SourceTable As String
            Get
                Return Text(Element, "SourceTable")
            End Get
        End Property

        Public ReadOnly Property SourceField As String
            Get
                Return Text(Element, "SourceField")
            End Get
        End Property

        ''' <summary>Relation fields: the matching field of the foreign table.</summary>
        Public Property ForeignName As String
            Get
                Return Text(Element, "ForeignName")
            End Get
            Set(value As String)
                SetAttr("ForeignName", value)
            End Set
        End Property

        ''' <summary>Recordset fields: the value in the current record; DBNull for Null.</summary>
        Public ReadOnly Property Value As Object
            Get
                ' Value can only be read in this stub, unlike DAO, where a recordset field's Value
                ' can be assigned between Edit or AddNew and Update.
                If _recordset Is Nothing Then Throw Store.NotFound("この操作はこのオブジェクトでは無効です。", 3219)
                Return _recordset.GetValue(_ordinal)
            End Get
        End Property

        Public ReadOnly Property OrdinalPosition As Integer
            Get
                Return Element.ElementsBeforeSelf("Field").Count()
            End Get
        End Property
    End Class

    Public Class Indexes
        Inherits DaoCollection(Of Index)
        Friend Sub New(s As Store, items As IEnumerable(Of Index))
            MyBase.New(s, items, 3265)
        End Sub
    End Class

    Public Class Index
        Inherits DaoObject

        Friend Sub New(s As Store, e As XElement)
            MyBase.New(s, e)
        End Sub

        Public ReadOnly Property Primary As Boolean
            Get
                Return Bool(Element, "Primary")
            End Get
        End Property

        Public ReadOnly Property Unique As Boolean
            Get
                Return Bool(Element, "Unique")
            End Get
        End Property

        Public ReadOnly Property Required As Boolean
            Get
                Return Bool(Element, "Required")
            End Get
        End Property

        Public ReadOnly Property IgnoreNulls As Boolean
            Get
                Return Bool(Element, "IgnoreNulls")
            End Get
        End Property

        ''' <summary>The indexed fields (the Fields attribute, ';'-separated), each with its Name.</summary>
        Public ReadOnly Property Fields As Object
            Get
                Dim names = Text(Element, "Fields").Split(";"c).Where(Function(n) n <> "")
                Return New Fields(Store, names.Select(Function(n) New Field(Store, New XElement("Field", New XAttribute("Name", n)))))
            End Get
        End Property
    End Class

    Public Class QueryDefs
        Inherits DaoCollection(Of QueryDef)
        Friend Sub New(s As Store, items As IEnumerable(Of QueryDef))
            MyBase.New(s, items, 3265)
        End Sub
    End Class

    Public Class QueryDef
        Inherits DaoObject

        Friend Sub New(s As Store, e As XElement)
            MyBase.New(s, e)
        End Sub

        ''' <summary>The SQL text with CRLF line breaks, as Access stores it.</summary>
        Public Property SQL As String
            Get
                Return Properties.SqlText(Element)
            End Get
            Set(value As String)
                Element.SetElementValue("SQL", value)
                Store.Save()
            End Set
        End Property

        Public ReadOnly Property Type As Integer
            Get
                Return Int(Element, "Type")
            End Get
        End Property

        Public ReadOnly Property Fields As Fields
            Get
                Return New Fields(Store, Element.Elements("Field").Select(Function(e) New Field(Store, e)))
            End Get
        End Property

        Public ReadOnly Property Parameters As Parameters
            Get
                Return New Parameters(Store, Element.Elements("Parameter").Select(Function(e) New Parameter(Store, e)))
            End Get
        End Property
    End Class

    Public Class Parameters
        Inherits DaoCollection(Of Parameter)
        Friend Sub New(s As Store, items As IEnumerable(Of Parameter))
            MyBase.New(s, items, 3265)
        End Sub
    End Class

    Public Class Parameter
        Inherits DaoObject

        Friend Sub New(s As Store, e As XElement)
            MyBase.New(s, e)
        End Sub

        Public ReadOnly Property Type As Integer
            Get
                Return Int(Element, "Type")
            End Get
        End Property
    End Class

    Public Class Relations
        Inherits DaoCollection(Of Relation)
        Friend Sub New(s As Store, items As IEnumerable(Of Relation))
            MyBase.New(s, items, 3265)
        End Sub
    End Class

    Public Class Relation
        Inherits DaoObject

        Friend Sub New(s As Store, e As XElement)
            MyBase.New(s, e)
        End Sub

        Public ReadOnly Property Table As String
            Get
                Return Text(Element, "Table")
            End Get
        End Property

        Public ReadOnly Property ForeignTable As String
            Get
                Return Text(Element, "ForeignTable")
            End Get
        End Property

        Public Property Attributes As Integer
            Get
                Return Int(Element, "Attributes")
            End Get
            Set(value As Integer)
                SetAttr("Attributes", value)
            End Set
        End Property

        Public ReadOnly Property Fields As Fields
            Get
                Return New Fields(Store, Element.Elements("Field").Select(Function(e) New Field(Store, e)))
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The properties of an object: its &lt;Property&gt; children, then its own attributes (the built-in properties)
    ''' and a query's SQL. A name found nowhere does not exist: error 3270, as in DAO.
    ''' </summary>
    Public Class Properties
        Implements IEnumerable
        Private ReadOnly _store As Store
        Private ReadOnly _owner As XElement

        Friend Sub New(s As Store, owner As XElement)
            _store = s
            _owner = owner
        End Sub

        Friend Shared Function SqlText(owner As XElement) As String
            Return CStr(owner.Element("SQL")).Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)
        End Function

        Private Function All() As List(Of [Property])
            Dim list = _owner.Elements("Property").Select(Function(e) New [Property](_store, e, Nothing)).ToList()
            If _owner.Parent IsNot Nothing Then
                For Each a In _owner.Attributes()
                    list.Add(New [Property](_store, _owner, a.Name.LocalName))
                Next
                If _owner.Element("SQL") IsNot Nothing Then list.Add(New [Property](_store, _owner, "SQL"))
            End If
            Return list
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return All().Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Object) As [Property]
            Get
                Dim list = All()
                If TypeOf Index Is String Then
                    Dim found = list.FirstOrDefault(Function(p) String.Equals(p.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                    If found Is Nothing Then Throw Store.NotFound("プロパティが見つかりません: " & CStr(Index), 3270)
                    Return found
                End If
                Return list(CInt(Index))
            End Get
        End Property

        Public Sub Delete(Name As String)
            Dim e = _owner.Elements("Property").FirstOrDefault(Function(x) x.@Name = Name)
            If e Is Nothing Then Throw Store.NotFound("プロパティが見つかりません: " & Name, 3265)
            e.Remove()
            _store.Save()
        End Sub

        ''' <summary>
        ''' Does nothing here, unlike DAO's Properties.Refresh; Count, Item and For Each rebuild the
        ''' list from the element on every call instead.
        ''' </summary>
        Public Sub Refresh()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return All().GetEnumerator()
        End Function
    End Class

    Public Class [Property]
        Inherits DaoObject
        Private ReadOnly _attribute As String
        Private Shared ReadOnly TextAttributes As String() = {"Name", "DefaultValue", "ValidationRule", "ValidationText",
            "SourceTable", "SourceField", "ForeignName", "Table", "ForeignTable", "Connect", "Fields"}

        ''' <summary>attribute Nothing: a &lt;Property Name Value Type&gt; element; else that attribute of owner.</summary>
        Friend Sub New(s As Store, e As XElement, attribute As String)
            MyBase.New(s, e)
            _attribute = attribute
        End Sub

        Public Shadows ReadOnly Property Name As String
            Get
                Return If(_attribute, Text(Element, "Name"))
            End Get
        End Property

        Public ReadOnly Property Type As Integer
            Get
                ' Built-in properties always report dbText in this stub, unlike DAO, where each
                ' built-in property keeps its own type (Attributes, for one, is a Long).
                Return If(_attribute Is Nothing, Int(Element, "Type"), DataTypeEnum.dbText)
            End Get
        End Property

        ''' <summary>
        ''' A &lt;Property&gt; value as its Type says (1 Boolean, 2-4 Integer, 6-7 Double, else String); a built-in
        ''' attribute as Boolean/Integer when it is one, the text ones as String.
        ''' </summary>
        Public Property Value As Object
            Get
                If _attribute = "SQL" Then Return Properties.SqlText(Element)
                If _attribute IsNot Nothing Then
                    Dim v = Text(Element, _attribute)
                    Return If(TextAttributes.Contains(_attribute), v, Typed(v))
                End If
                Dim s = Text(Element, "Value")
                Select Case Int(Element, "Type")
                    Case DataTypeEnum.dbBoolean : Return s = "True" OrElse s = "-1"
                    Case DataTypeEnum.dbByte, DataTypeEnum.dbInteger, DataTypeEnum.dbLong : Return Integer.Parse(s, CultureInfo.InvariantCulture)
                    Case DataTypeEnum.dbSingle, DataTypeEnum.dbDouble : Return Double.Parse(s, CultureInfo.InvariantCulture)
                    Case Else : Return s
                End Select
            End Get
            Set(value As Object)
                If _attribute = "SQL" Then
                    Element.SetElementValue("SQL", value)
                    Store.Save()
                Else
                    SetValue(Element, If(_attribute, "Value"), value)
                    If Element.Parent IsNot Nothing Then Store.Save()
                End If
            End Set
        End Property
    End Class

End Namespace
