' Stand-in for the DAO Recordset of Access 2013 (Microsoft.Office.Interop.Access.Dao): there is no Office on this
' machine. A recordset walks the <Row> elements of a table in the database file; FindFirst evaluates the criteria
' text (comparisons, AND/OR/NOT, LIKE with * ? #, IsNumeric, IsNull, 'text', #date# and number literals, [bracketed]
' and table.field names).
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop.Access

Namespace Microsoft.Office.Interop.Access.Dao

    Public Class Recordset
        Private ReadOnly _store As Store
        Private ReadOnly _fieldElements As List(Of XElement)
        Private ReadOnly _rows As List(Of XElement)
        Private _position As Integer

        Friend Sub New(s As Store, table As XElement)
            _store = s
            _fieldElements = table.Elements("Field").ToList()
            _rows = table.Elements("Row").ToList()
        End Sub

        Public ReadOnly Property Fields As Fields
            Get
                Return New Fields(_store, _fieldElements.Select(Function(e, i) New Field(_store, e, Me, i)))
            End Get
        End Property

        Public ReadOnly Property RecordCount As Integer
            Get
                ' Always the full row count in this stub, unlike DAO, where a dynaset or snapshot
                ' recordset counts only the records visited until MoveLast has been called.
                Return _rows.Count
            End Get
        End Property

        Public ReadOnly Property EOF As Boolean
            Get
                Return _position >= _rows.Count
            End Get
        End Property

        Public ReadOnly Property BOF As Boolean
            Get
                Return _position < 0 OrElse _rows.Count = 0
            End Get
        End Property

        ''' <summary>
        ''' Writable in this stub, unlike DAO, where NoMatch is read-only and only the Find and Seek
        ''' methods set it.
        ''' </summary>
        Public Property NoMatch As Boolean

        Public Sub MoveNext()
            If EOF Then Throw Store.NotFound("カレント レコードがありません。", 3021)
            _position += 1
        End Sub

        ''' <summary>
        ''' Does nothing in this stub, unlike DAO, where a closed Recordset can no longer be used;
        ''' this one keeps working after Close.
        ''' </summary>
        Public Sub Close()
        End Sub

        ''' <summary>
        ''' Works on every recordset in this stub, unlike DAO, where FindFirst raises an error on a
        ''' table-type recordset.
        ''' </summary>
        Public Sub FindFirst(Criteria As String)
            Dim expr = New CriteriaParser(Criteria).Parse()
            For i = 0 To _rows.Count - 1
                Dim row = i
                If IsTrue(expr(Function(name) ValueOf(row, IndexOf(name)))) Then
                    _position = i
                    NoMatch = False
                    Return
                End If
            Next
            ' No match leaves the current record where it was.
            NoMatch = True
        End Sub

        Friend Function IndexOf(name As String) As Integer
            Dim i = _fieldElements.FindIndex(Function(e) String.Equals(e.@Name, name, StringComparison.OrdinalIgnoreCase))
            If i < 0 AndAlso name.Contains(".") Then Return IndexOf(name.Substring(name.LastIndexOf("."c) + 1).Trim("["c, "]"c))
            If i < 0 Then Throw Store.NotFound("フィールド '" & name & "' が見つかりません。", 3070)
            Return i
        End Function

        ''' <summary>The typed value of a row's field: DBNull for Null, else by the field's DAO type.</summary>
        Private Function ValueOf(row As Integer, field As Integer) As Object
            Dim v = _rows(row).Elements("V").ElementAtOrDefault(field)
            If v Is Nothing OrElse Bool(v, "Null") Then Return DBNull.Value
            Dim s = v.Value
            Select Case Int(_fieldElements(field), "Type")
                Case DataTypeEnum.dbBoolean : Return s = "True" OrElse s = "-1"
                Case DataTypeEnum.dbByte : Return Byte.Parse(s, CultureInfo.InvariantCulture)
                Case DataTypeEnum.dbInteger : Return Short.Parse(s, CultureInfo.InvariantCulture)
                Case DataTypeEnum.dbLong : Return Integer.Parse(s, CultureInfo.InvariantCulture)
                Case DataTypeEnum.dbCurrency : Return Decimal.Parse(s, CultureInfo.InvariantCulture)
                Case DataTypeEnum.dbSingle : Return Single.Parse(s, CultureInfo.InvariantCulture)
                Case DataTypeEnum.dbDouble : Return Double.Parse(s, CultureInfo.InvariantCulture)
                Case DataTypeEnum.dbDate : Return Date.Parse(s, CultureInfo.InvariantCulture)
                Case Else : Return s
            End Select
        End Function

        Friend Function GetValue(field As Integer) As Object
            If EOF OrElse BOF Then Throw Store.NotFound("カレント レコードがありません。", 3021)
            Return ValueOf(_position, field)
        End Function

        Private Shared Function IsTrue(v As Object) As Boolean
            Return TypeOf v Is Boolean AndAlso CBool(v)
        End Function
    End Class

    ''' <summary>Parses Access criteria into a function of the field values (name -> value); Null is DBNull.</summary>
    Friend Class CriteriaParser
        Private ReadOnly _tokens As New List(Of String)
        Private _i As Integer

        Friend Sub New(text As String)
            Dim m = Regex.Matches(text, "\s*('(?:[^']|'')*'|""(?:[^""]|"""")*""|#[^#]*#|<>|<=|>=|[=<>(),]|(?:\[[^\]]*\]|[^\s()=<>,'""#\[\]]+)(?:\.(?:\[[^\]]*\]|[^\s()=<>,'""#\[\]]+))*)")
            For Each t As Match In m
                _tokens.Add(t.Groups(1).Value)
            Next
        End Sub

        Private Function Peek() As String
            Return If(_i < _tokens.Count, _tokens(_i), "")
        End Function

        Private Function Accept(word As String) As Boolean
            If String.Equals(Peek(), word, StringComparison.OrdinalIgnoreCase) Then
                _i += 1
                Return True
            End If
            Return False
        End Function

        Friend Function Parse() As Func(Of Func(Of String, Object), Object)
            Dim e = ParseOr()
            If _i < _tokens.Count Then Throw Store.NotFound("抽出条件の構文エラー: " & Peek(), 3077)
            Return e
        End Function

        Private Function ParseOr() As Func(Of Func(Of String, Object), Object)
            Dim left = ParseAnd()
            While Accept("OR")
                Dim a = left, b = ParseAnd()
                left = Function(r) Logic(a(r), b(r), False)
            End While
            Return left
        End Function

        Private Function ParseAnd() As Func(Of Func(Of String, Object), Object)
            Dim left = ParseNot()
            While Accept("AND")
                Dim a = left, b = ParseNot()
                left = Function(r) Logic(a(r), b(r), True)
            End While
            Return left
        End Function

        Private Function ParseNot() As Func(Of Func(Of String, Object), Object)
            If Accept("NOT") Then
                Dim a = ParseNot()
                Return Function(r)
                           Dim v = a(r)
                           Return If(TypeOf v Is DBNull, v, Not ToBool(v))
                       End Function
            End If
            Return ParseComparison()
        End Function

        Private Function ParseComparison() As Func(Of Func(Of String, Object), Object)
            Dim left = ParseOperand()
            Dim op = Peek().ToUpperInvariant()
            Select Case op
                Case "=", "<>", "<", ">", "<=", ">="
                    _i += 1
                    Dim right = ParseOperand()
                    Return Function(r) Compare(left(r), right(r), op)
                Case "LIKE"
                    _i += 1
                    Dim right = ParseOperand()
                    Return Function(r) IsLike(left(r), right(r))
                Case "IS"
                    _i += 1
                    Dim negate = Accept("NOT")
                    If Not Accept("NULL") Then Throw Store.NotFound("抽出条件の構文エラー: IS", 3077)
                    Return Function(r) (TypeOf left(r) Is DBNull) <> negate
            End Select
            Return left
        End Function

        Private Function ParseOperand() As Func(Of Func(Of String, Object), Object)
            Dim t = Peek()
            _i += 1
            If t = "" Then Throw Store.NotFound("抽出条件の構文エラー", 3077)
            If t = "(" Then
                Dim inner = ParseOr()
                If Not Accept(")") Then Throw Store.NotFound("抽出条件の構文エラー: )", 3077)
                Return inner
            End If
            If t.StartsWith("'") OrElse t.StartsWith("""") Then
                Dim q = t(0)
                Dim s = t.Substring(1, t.Length - 2).Replace(q & q, q)
                Return Function(r) s
            End If
            If t.StartsWith("#") Then
                Dim d = Date.Parse(t.Trim("#"c), CultureInfo.InvariantCulture)
                Return Function(r) d
            End If
            Dim n As Double
            If Double.TryParse(t, NumberStyles.Float, CultureInfo.InvariantCulture, n) Then Return Function(r) n
            Select Case t.ToUpperInvariant()
                Case "TRUE" : Return Function(r) True
                Case "FALSE" : Return Function(r) False
                Case "NULL" : Return Function(r) DBNull.Value
            End Select
            If Accept("(") Then
                Dim fn = t.ToUpperInvariant()
                Dim arg = ParseOr()
                If Not Accept(")") Then Throw Store.NotFound("抽出条件の構文エラー: )", 3077)
                Select Case fn
                    Case "ISNUMERIC" : Return Function(r) IsNumber(arg(r))
                    Case "ISNULL" : Return Function(r) TypeOf arg(r) Is DBNull
                    Case "TRIM" : Return Function(r) If(TypeOf arg(r) Is DBNull, arg(r), CStr(arg(r)).Trim())
                    Case "LEN" : Return Function(r) If(TypeOf arg(r) Is DBNull, arg(r), CObj(CStr(arg(r)).Length))
                End Select
                ' Only IsNumeric, IsNull, Trim and Len are recognised in this stub, unlike DAO
                ' criteria, which accept many more built-in functions; any other name raises error
                ' 3085 here.
                Throw Store.NotFound("式の中に未定義の関数 '" & t & "' があります。", 3085)
            End If
            Dim name = t.Replace("[", "").Replace("]", "")
            Return Function(r) r(name)
        End Function

        Private Shared Function IsNumber(v As Object) As Boolean
            If TypeOf v Is DBNull Then Return False
            If TypeOf v Is String Then
                Dim d As Double
                Return Double.TryParse(CStr(v).Trim(), NumberStyles.Float Or NumberStyles.AllowThousands, CultureInfo.InvariantCulture, d)
            End If
            Return TypeOf v Is Byte OrElse TypeOf v Is Short OrElse TypeOf v Is Integer OrElse TypeOf v Is Double OrElse
                   TypeOf v Is Single OrElse TypeOf v Is Decimal OrElse TypeOf v Is Boolean
        End Function

        ''' <summary>Access's Boolean as a number: True -1, False 0.</summary>
        Private Shared Function ToBool(v As Object) As Boolean
            If TypeOf v Is Boolean Then Return CBool(v)
            Return CDbl(v) <> 0
        End Function

        Private Shared Function Logic(a As Object, b As Object, isAnd As Boolean) As Object
            Dim aNull = TypeOf a Is DBNull, bNull = TypeOf b Is DBNull
            If isAnd Then
                If (Not aNull AndAlso Not ToBool(a)) OrElse (Not bNull AndAlso Not ToBool(b)) Then Return False
                If aNull OrElse bNull Then Return DBNull.Value
                Return True
            End If
            If (Not aNull AndAlso ToBool(a)) OrElse (Not bNull AndAlso ToBool(b)) Then Return True
            If aNull OrElse bNull Then Return DBNull.Value
            Return False
        End Function

        ''' <summary>Numbers (Booleans as -1/0) and dates compare by value, text without regard to case.</summary>
        Private Shared Function Compare(a As Object, b As Object, op As String) As Object
            If TypeOf a Is DBNull OrElse TypeOf b Is DBNull Then Return DBNull.Value
            Dim c As Integer
            If TypeOf a Is Date OrElse TypeOf b Is Date Then
                c = CDate(a).CompareTo(CDate(b))
            ElseIf IsNumber(a) AndAlso IsNumber(b) AndAlso Not (TypeOf a Is String AndAlso TypeOf b Is String) Then
                c = AsNumber(a).CompareTo(AsNumber(b))
            Else
                c = String.Compare(CStr(a), CStr(b), StringComparison.OrdinalIgnoreCase)
            End If
            Select Case op
                Case "=" : Return c = 0
                Case "<>" : Return c <> 0
                Case "<" : Return c < 0
                Case ">" : Return c > 0
                Case "<=" : Return c <= 0
                Case Else : Return c >= 0
            End Select
        End Function

        Private Shared Function AsNumber(v As Object) As Double
            If TypeOf v Is Boolean Then Return If(CBool(v), -1, 0)
            If TypeOf v Is String Then Return Double.Parse(CStr(v).Trim(), NumberStyles.Float Or NumberStyles.AllowThousands, CultureInfo.InvariantCulture)
            Return Convert.ToDouble(v, CultureInfo.InvariantCulture)
        End Function

        ''' <summary>Access LIKE: * any run, ? one character, # one digit, [..] a set; whole value, any case.</summary>
        Private Shared Function IsLike(a As Object, pattern As Object) As Object
            If TypeOf a Is DBNull OrElse TypeOf pattern Is DBNull Then Return DBNull.Value
            Dim p = CStr(pattern)
            Dim rx As New Text.StringBuilder("^")
            Dim k = 0
            While k < p.Length
                Dim ch = p(k)
                Select Case ch
                    Case "*"c : rx.Append(".*")
                    Case "?"c : rx.Append(".")
                    Case "#"c : rx.Append("[0-9]")
                    Case "["c
                        Dim close = p.IndexOf("]"c, k + 1)
                        Dim setText = p.Substring(k + 1, close - k - 1)
                        If setText.StartsWith("!") Then setText = "^" & setText.Substring(1)
                        rx.Append("[").Append(setText.Replace("\", "\\")).Append("]")
                        k = close
                    Case Else : rx.Append(Regex.Escape(ch.ToString()))
                End Select
                k += 1
            End While
            Return Regex.IsMatch(ToText(a), rx.Append("$").ToString(), RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        End Function
    End Class

End Namespace
