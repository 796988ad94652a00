''' <summary>
''' 試験データと成績データの型付きデータセット
''' </summary>
''' <remarks>
''' The columns, keys and relations come from MosDataSet.xsd (embedded in this assembly), merged
''' into the typed tables below when the set is made. The typed members reach columns and
''' relations by their names in that schema.
''' </remarks>
<System.ComponentModel.DesignerCategory("code")>
Public Class MosDataSet
    Inherits DataSet

    Public Sub New()
        ' The typed tables are added empty, before the merge; Merge pairs tables by name and fills
        ' these with columns, keys and relations. A table left out here would come from the schema
        ' as a plain DataTable, and its typed property below would fail to convert it.
        Me.Tables.Add(New TestDataTable)
        Me.Tables.Add(New GenreDataTable)
        Me.Tables.Add(New QuestionGroupDataTable)
        Me.Tables.Add(New QuestionDataTable)
        Me.Tables.Add(New QuestionTaskDataTable)
        Me.Tables.Add(New TestResultImageDataTable)
        Me.Tables.Add(New TestResultDataTable)
        Me.Tables.Add(New TestResultDetailDataTable)
        Me.Tables.Add(New UpdateInfoDataTable)
        Me.Tables.Add(New LastUpdateDataTable)
        ' ReadXmlSchema skips tables that already exist, so the schema is read into a plain set and
        ' merged into the typed tables (columns, keys, relations and foreign keys).
        Using schema As New DataSet
            ' The resource name is the assembly's root namespace plus the file name; if it does
            ' not match the embedded resource exactly, GetManifestResourceStream returns Nothing
            ' instead of a stream.
            Using stream = GetType(MosDataSet).Assembly.GetManifestResourceStream("Zalrovan.Mos.Core.MosDataSet.xsd")
                schema.ReadXmlSchema(stream)
            End Using
            ' Taking the set name from the schema keeps the root element name the same as the
            ' schema's when this set is written or read as XML.
            Me.DataSetName = schema.DataSetName
            ' AddWithKey brings the primary keys as well as the columns, which Rows.Find in
            ' FindByTestId and FindByTestResultId needs; the relations arrive under the names the
            ' row classes use in GetChildRows and GetParentRow.
            Me.Merge(schema, False, MissingSchemaAction.AddWithKey)
        End Using
    End Sub

    Public ReadOnly Property Test As TestDataTable
        Get
            ' Tables returns a plain DataTable; the narrowing conversion works because the
            ' constructor placed a TestDataTable under this name. Every table property below
            ' depends on the same pairing.
            Return Me.Tables("Test")
        End Get
    End Property

    Public ReadOnly Property Genre As GenreDataTable
        Get
            Return Me.Tables("Genre")
        End Get
    End Property

    Public ReadOnly Property QuestionGroup As QuestionGroupDataTable
        Get
            Return Me.Tables("QuestionGroup")
        End Get
    End Property

    Public ReadOnly Property Question As QuestionDataTable
        Get
            Return Me.Tables("Question")
        End Get
    End Property

    Public ReadOnly Property QuestionTask As QuestionTaskDataTable
        Get
            Return Me.Tables("QuestionTask")
        End Get
    End Property

    Public ReadOnly Property TestResultImage As TestResultImageDataTable
        Get
            Return Me.Tables("TestResultImage")
        End Get
    End Property

    Public ReadOnly Property TestResult As TestResultDataTable
        Get
            Return Me.Tables("TestResult")
        End Get
    End Property

    Public ReadOnly Property TestResultDetail As TestResultDetailDataTable
        Get
            Return Me.Tables("TestResultDetail")
        End Get
    End Property

    Public ReadOnly Property UpdateInfo As UpdateInfoDataTable
        Get
            Return Me.Tables("UpdateInfo")
        End Get
    End Property

    Public ReadOnly Property LastUpdate As LastUpdateDataTable
        Get
            Return Me.Tables("LastUpdate")
        End Get
    End Property

    ''' <summary>問題を問題番号の順に並べる比較子</summary>
    Public Class QuestionNumberCompare
        Implements IComparer(Of QuestionRow)

        Public Function Compare(x As QuestionRow, y As QuestionRow) As Integer Implements IComparer(Of QuestionRow).Compare
            ' Compares as integers, so Numbers 3 and 10 give a negative result and 3 sorts first,
            ' where a text comparison would put "10" before "3". Passing Nothing for either row
            ' throws.
            Return x.Number.CompareTo(y.Number)
        End Function
    End Class

    ' ---- Test ----
    Public Class TestDataTable
        Inherits TypedTableBase(Of TestRow)

        Public Sub New()
            ' This name must match a table in the schema; otherwise the merge leaves this table
            ' without columns and adds a second, plain table. Each typed table's constructor
            ' follows this rule.
            Me.TableName = "Test"
        End Sub

        Public Function FindByTestId(testId As Integer) As TestRow
            ' Looks up by the primary key the schema supplies and returns Nothing when no row has
            ' this id; without a primary key, Find throws MissingPrimaryKeyException.
            Return Me.Rows.Find(testId)
        End Function

        Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
            ' The table calls this for every row it creates, including rows loaded from XML, so
            ' each row in this table is a TestRow.
            Return New TestRow(builder)
        End Function

        Protected Overrides Function GetRowType() As Type
            ' The table uses this type when it builds row arrays, such as those returned by
            ' GetChildRows, so casts to arrays like QuestionRow() in the row classes succeed.
            Return GetType(TestRow)
        End Function
    End Class

    Public Class TestRow
        Inherits DataRow

        ''' <summary>
        ''' Rows are made only by their table through NewRowFromBuilder, since a DataRowBuilder
        ''' comes from the table; each row class here follows this pattern.
        ''' </summary>
        Friend Sub New(builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public Property TestId As Integer
            Get
                ' Reads the column by name and converts the Object to Integer; DBNull cannot
                ' convert and throws InvalidCastException, and a column name the schema lacks
                ' throws ArgumentException. Each typed getter in this file works this way.
                Return Me("TestId")
            End Get
            Set(value As Integer)
                Me("TestId") = value
            End Set
        End Property

        Public Property Name As String
            Get
                ' DBNull in this column makes the getter throw rather than return Nothing or an
                ' empty string.
                Return Me("Name")
            End Get
            Set(value As String)
                Me("Name") = value
            End Set
        End Property

        Public Property Sort As Integer
            Get
                Return Me("Sort")
            End Get
            Set(value As Integer)
                Me("Sort") = value
            End Set
        End Property

        Public Property IsRandamTest As Boolean
            Get
                Return Me("IsRandamTest")
            End Get
            Set(value As Boolean)
                Me("IsRandamTest") = value
            End Set
        End Property

        Public Property QuestionCount As Integer
            Get
                Return Me("QuestionCount")
            End Get
            Set(value As Integer)
                Me("QuestionCount") = value
            End Set
        End Property

        Public Property RealModeFileName As String
            Get
                Return Me("RealModeFileName")
            End Get
            Set(value As String)
                Me("RealModeFileName") = value
            End Set
        End Property

        Public Property InstructionSubject As String
            Get
                Return Me("InstructionSubject")
            End Get
            Set(value As String)
                Me("InstructionSubject") = value
            End Set
        End Property

        Public Property InstructionContent As String
            Get
                Return Me("InstructionContent")
            End Get
            Set(value As String)
                Me("InstructionContent") = value
            End Set
        End Property

        Public Function GetQuestionRows() As QuestionRow()
            ' Follows the schema relation by its name and returns an empty array when the test has
            ' no question rows.
            Return Me.GetChildRows("FK_Test_Question")
        End Function

        Public Function GetQuestionGroupRows() As QuestionGroupRow()
            Return Me.GetChildRows("FK_Test_QuestionGroup")
        End Function

        Public Function GetTestResultImageRows() As TestResultImageRow()
            Return Me.GetChildRows("FK_Test_TestResultImage")
        End Function
    End Class

    ' ---- Genre ----
    Public Class GenreDataTable
        Inherits TypedTableBase(Of GenreRow)

        Public Sub New()
            Me.TableName = "Genre"
        End Sub

        Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
            Return New GenreRow(builder)
        End Function

        Protected Overrides Function GetRowType() As Type
            Return GetType(GenreRow)
        End Function
    End Class

    Public Class GenreRow
        Inherits DataRow

        Friend Sub New(builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public Property GenreId As Integer
            Get
                Return Me("GenreId")
            End Get
            Set(value As Integer)
                Me("GenreId") = value
            End Set
        End Property

        Public Property Name As String
            Get
                Return Me("Name")
            End Get
            Set(value As String)
                Me("Name") = value
            End Set
        End Property

        Public Property Number As Integer
            Get
                Return Me("Number")
            End Get
            Set(value As Integer)
                Me("Number") = value
            End Set
        End Property

        Public Function GetQuestionRows() As QuestionRow()
            ' A question with a null GenreId has no genre parent, so it never appears here.
            Return Me.GetChildRows("FK_Genre_Question")
        End Function
    End Class

    ' ---- QuestionGroup ----
    Public Class QuestionGroupDataTable
        Inherits TypedTableBase(Of QuestionGroupRow)

        Public Sub New()
            Me.TableName = "QuestionGroup"
        End Sub

        Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
            Return New QuestionGroupRow(builder)
        End Function

        Protected Overrides Function GetRowType() As Type
            Return GetType(QuestionGroupRow)
        End Function
    End Class

    Public Class QuestionGroupRow
        Inherits DataRow

        Friend Sub New(builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public Property QuestionGroupId As Integer
            Get
                Return Me("QuestionGroupId")
            End Get
            Set(value As Integer)
                Me("QuestionGroupId") = value
            End Set
        End Property

        Public Property TestId As Integer
            Get
                Return Me("TestId")
            End Get
            Set(value As Integer)
                Me("TestId") = value
            End Set
        End Property

        Public Property Name As String
            Get
                Return Me("Name")
            End Get
            Set(value As String)
                Me("Name") = value
            End Set
        End Property

        Public Property Number As Integer
            Get
                Return Me("Number")
            End Get
            Set(value As Integer)
                Me("Number") = value
            End Set
        End Property

        Public ReadOnly Property TestRow As TestRow
            Get
                ' Returns Nothing when no Test row matches this group's key for the relation.
                Return Me.GetParentRow("FK_Test_QuestionGroup")
            End Get
        End Property

        Public Function GetQuestionRows() As QuestionRow()
            Return Me.GetChildRows("FK_QuestionGroup_Question")
        End Function
    End Class

    ' ---- Question ----
    Public Class QuestionDataTable
        Inherits TypedTableBase(Of QuestionRow)

        Public Sub New()
            Me.TableName = "Question"
        End Sub

        Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
            Return New QuestionRow(builder)
        End Function

        Protected Overrides Function GetRowType() As Type
            Return GetType(QuestionRow)
        End Function
    End Class

    Public Class QuestionRow
        Inherits DataRow

        Friend Sub New(builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public Property QuestionId As Integer
            Get
                Return Me("QuestionId")
            End Get
            Set(value As Integer)
                Me("QuestionId") = value
            End Set
        End Property

        Public Property TestId As Integer
            Get
                Return Me("TestId")
            End Get
            Set(value As Integer)
                Me("TestId") = value
            End Set
        End Property

        ''' <summary>試験の中での問題番号(1から)</summary>
        Public Property Number As Integer
            Get
                Return Me("Number")
            End Get
            Set(value As Integer)
                Me("Number") = value
            End Set
        End Property

        Public Property QuestionGroupId As Integer
            Get
                Return Me("QuestionGroupId")
            End Get
            Set(value As Integer)
                Me("QuestionGroupId") = value
            End Set
        End Property

        Public Property GenreId As Integer
            Get
                Return Me("GenreId")
            End Get
            Set(value As Integer)
                Me("GenreId") = value
            End Set
        End Property

        ''' <summary>
        ''' GenreId may hold DBNull; call this before reading GenreId, whose getter throws on
        ''' DBNull. GenreRow is Nothing in that case.
        ''' </summary>
        Public Function IsGenreIdNull() As Boolean
            Return Me.IsNull("GenreId")
        End Function

        Public ReadOnly Property TestRow As TestRow
            Get
                Return Me.GetParentRow("FK_Test_Question")
            End Get
        End Property

        Public ReadOnly Property QuestionGroupRow As QuestionGroupRow
            Get
                ' Returns Nothing when no group matches this question's key for the relation.
                Return Me.GetParentRow("FK_QuestionGroup_Question")
            End Get
        End Property

        Public ReadOnly Property GenreRow As GenreRow
            Get
                Return Me.GetParentRow("FK_Genre_Question")
            End Get
        End Property

        Public Function GetQuestionTaskRows() As QuestionTaskRow()
            Return Me.GetChildRows("FK_Question_QuestionTask")
        End Function
    End Class

    ' ---- QuestionTask ----
    Public Class QuestionTaskDataTable
        Inherits TypedTableBase(Of QuestionTaskRow)

        Public Sub New()
            Me.TableName = "QuestionTask"
        End Sub

        Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
            Return New QuestionTaskRow(builder)
        End Function

        Protected Overrides Function GetRowType() As Type
            Return GetType(QuestionTaskRow)
        End Function
    End Class

    Public Class QuestionTaskRow
        Inherits DataRow

        Friend Sub New(builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public Property QuestionTaskId As Integer
            Get
                Return Me("QuestionTaskId")
            End Get
            Set(value As Integer)
                Me("QuestionTaskId") = value
            End Set
        End Property

        Public Property QuestionId As Integer
            Get
                Return Me("QuestionId")
            End Get
            Set(value As Integer)
                Me("QuestionId") = value
            End Set
        End Property

        ''' <summary>問題の中での課題番号(1から)</summary>
        Public Property Number As Integer
            Get
                Return Me("Number")
            End Get
            Set(value As Integer)
                Me("Number") = value
            End Set
        End Property

        ''' <summary>課題の階層。データには QuestionTaskLevel の名前(Level1 など)で入る。</summary>
        Public Property ContentsLevel As QuestionTaskLevel
            Get
                ' Enum.Parse is case-sensitive here: "Level1" gives QuestionTaskLevel.Level1,
                ' while "level1" or an unknown name throws ArgumentException. A numeric string
                ' such as "2" also parses, to the value 2, even if no member has that value.
                Return [Enum].Parse(GetType(QuestionTaskLevel), Me("ContentsLevel"))
            End Get
            Set(value As QuestionTaskLevel)
                ' Stores the member name, so the getter reads back the same value; a value that
                ' matches no member is written as its digits and also reads back.
                Me("ContentsLevel") = value.ToString()
            End Set
        End Property

        Public Property TargetName As String
            Get
                Return Me("TargetName")
            End Get
            Set(value As String)
                Me("TargetName") = value
            End Set
        End Property

        ''' <summary>課題文(HTML の断片)</summary>
        Public Property Contents As String
            Get
                Return Me("Contents")
            End Get
            Set(value As String)
                Me("Contents") = value
            End Set
        End Property
    End Class

    ' ---- TestResultImage ----
    Public Class TestResultImageDataTable
        Inherits TypedTableBase(Of TestResultImageRow)

        Public Sub New()
            Me.TableName = "TestResultImage"
        End Sub

        Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
            Return New TestResultImageRow(builder)
        End Function

        Protected Overrides Function GetRowType() As Type
            Return GetType(TestResultImageRow)
        End Function
    End Class

    Public Class TestResultImageRow
        Inherits DataRow

        Friend Sub New(builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public Property TestResultImageId As Integer
            Get
                Return Me("TestResultImageId")
            End Get
            Set(value As Integer)
                Me("TestResultImageId") = value
            End Set
        End Property

        Public Property TestId As Integer
            Get
                Return Me("TestId")
            End Get
            Set(value As Integer)
                Me("TestId") = value
            End Set
        End Property

        ''' <summary>ResultImages/Test{Sort}/ にあるサンプル画像のファイル名</summary>
        Public Property Name As String
            Get
                Return Me("Name")
            End Get
            Set(value As String)
                Me("Name") = value
            End Set
        End Property

        Public Property Number As Integer
            Get
                Return Me("Number")
            End Get
            Set(value As Integer)
                Me("Number") = value
            End Set
        End Property

        Public Property QuestionGroupId As Integer
            Get
                Return Me("QuestionGroupId")
            End Get
            Set(value As Integer)
                Me("QuestionGroupId") = value
            End Set
        End Property

        Public Function IsQuestionGroupIdNull() As Boolean
            ' QuestionGroupId may hold DBNull; QuestionGroupRow is then Nothing and the
            ' QuestionGroupId getter throws, so check this first.
            Return Me.IsNull("QuestionGroupId")
        End Function

        Public ReadOnly Property TestRow As TestRow
            Get
                Return Me.GetParentRow("FK_Test_TestResultImage")
            End Get
        End Property

        Public ReadOnly Property QuestionGroupRow As QuestionGroupRow
            Get
                ' Uses a separate relation from the one TestRow follows; the image's group and its
                ' test are looked up independently.
                Return Me.GetParentRow("FK_QuestionGroup_TestResultImage")
            End Get
        End Property
    End Class

    ' ---- TestResult ----
    Public Class TestResultDataTable
        Inherits TypedTableBase(Of TestResultRow)

        Public Sub New()
            Me.TableName = "TestResult"
        End Sub

        Public ReadOnly Property TestResultIdColumn As DataColumn
            Get
                ' Looks the column up by name on each call and returns Nothing if the schema has
                ' no such column.
                Return Me.Columns("TestResultId")
            End Get
        End Property

        Public Function FindByTestResultId(testResultId As Integer) As TestResultRow
            Return Me.Rows.Find(testResultId)
        End Function

        Public Function NewTestResultRow() As TestResultRow
            ' The row starts detached: it has the column defaults and belongs to this table, but
            ' FindByTestResultId does not find it and Rows does not count it until
            ' AddTestResultRow adds it.
            Return Me.NewRow()
        End Function

        Public Sub AddTestResultRow(row As TestResultRow)
            ' Rows.Add checks the table's constraints, so a TestResultId already in the table
            ' throws ConstraintException; if the schema's foreign keys are in force, a row with no
            ' matching parent is refused as well.
            Me.Rows.Add(row)
        End Sub

        Public Sub RemoveTestResultRow(row As TestResultRow)
            ' Removes the row from the collection at once rather than marking it Deleted, so no
            ' deletion remains for AcceptChanges or an adapter to see; the row becomes detached.
            Me.Rows.Remove(row)
        End Sub

        Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
            Return New TestResultRow(builder)
        End Function

        Protected Overrides Function GetRowType() As Type
            Return GetType(TestResultRow)
        End Function
    End Class

    Public Class TestResultRow
        Inherits DataRow

        Friend Sub New(builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public Property TestResultId As Integer
            Get
                Return Me("TestResultId")
            End Get
            Set(value As Integer)
                Me("TestResultId") = value
            End Set
        End Property

        Public Property TestId As Integer
            Get
                Return Me("TestId")
            End Get
            Set(value As Integer)
                Me("TestId") = value
            End Set
        End Property

        Public Property IsSuccess As Boolean
            Get
                Return Me("IsSuccess")
            End Get
            Set(value As Boolean)
                Me("IsSuccess") = value
            End Set
        End Property

        ''' <summary>得点(満点は FullPoint)</summary>
        Public Property Point As Integer
            Get
                Return Me("Point")
            End Get
            Set(value As Integer)
                Me("Point") = value
            End Set
        End Property

        Public Property RequiredTime As TimeSpan
            Get
                ' The stored value is unboxed to TimeSpan; DBNull throws InvalidCastException.
                Return Me("RequiredTime")
            End Get
            Set(value As TimeSpan)
                Me("RequiredTime") = value
            End Set
        End Property

        Public Property TestDate As DateTime
            Get
                Return Me("TestDate")
            End Get
            Set(value As DateTime)
                Me("TestDate") = value
            End Set
        End Property

        ''' <summary>回答ファイルの内容(IsResultFileToBinaly が "True" のとき)</summary>
        Public Property WorkFile As Byte()
            Get
                ' Holds DBNull when no file was stored; check IsWorkFileNull first, because the
                ' getter throws on DBNull.
                Return Me("WorkFile")
            End Get
            Set(value As Byte())
                Me("WorkFile") = value
            End Set
        End Property

        Public Property WorkFileName As String
            Get
                Return Me("WorkFileName")
            End Get
            Set(value As String)
                Me("WorkFileName") = value
            End Set
        End Property

        Public Function IsWorkFileNull() As Boolean
            Return Me.IsNull("WorkFile")
        End Function

        Public Sub SetWorkFileNull()
            ' DBNull, not Nothing, marks the column as empty, and IsWorkFileNull returns True
            ' afterwards.
            Me("WorkFile") = DBNull.Value
        End Sub

        Public Function IsWorkFileNameNull() As Boolean
            ' WorkFileName has its own null check, separate from WorkFile's, so either column can
            ' be empty while the other holds a value.
            Return Me.IsNull("WorkFileName")
        End Function

        Public ReadOnly Property TestRow As TestRow
            Get
                Return Me.GetParentRow("FK_Test_TestResult")
            End Get
        End Property

        Public Function GetTestResultDetailRows() As TestResultDetailRow()
            ' Detail rows are reached through the schema relation; the result is an empty array
            ' when this result has none.
            Return Me.GetChildRows("FK_TestResult_TestResultDetail")
        End Function
    End Class

    ' ---- TestResultDetail ----
    Public Class TestResultDetailDataTable
        Inherits TypedTableBase(Of TestResultDetailRow)

        Public Sub New()
            Me.TableName = "TestResultDetail"
        End Sub

        Public Function NewTestResultDetailRow() As TestResultDetailRow
            ' Like NewTestResultRow, the row is detached until AddTestResultDetailRow adds it, so
            ' its key to the parent result should be set before then.
            Return Me.NewRow()
        End Function

        Public Sub AddTestResultDetailRow(row As TestResultDetailRow)
            Me.Rows.Add(row)
        End Sub

        Public Sub RemoveTestResultDetailRow(row As TestResultDetailRow)
            ' Removes at once, like RemoveTestResultRow, with no Deleted state left behind.
            Me.Rows.Remove(row)
        End Sub

        Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
            Return New TestResultDetailRow(builder)
        End Function

        Protected Overrides Function GetRowType() As Type
            Return GetType(TestResultDetailRow)
        End Function
    End Class

    Public Class TestResultDetailRow
        Inherits DataRow

        Friend Sub New(builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public Property TestResultId As Integer
            Get
                Return Me("TestResultId")
            End Get
            Set(value As Integer)
                Me("TestResultId") = value
            End Set
        End Property

        ''' <summary>課題番号(本番モードでは試験全体の通し番号)</summary>
        Public Property Number As Integer
            Get
                Return Me("Number")
            End Get
            Set(value As Integer)
                Me("Number") = value
            End Set
        End Property

        Public Property QuestionId As Integer
            Get
                Return Me("QuestionId")
            End Get
            Set(value As Integer)
                Me("QuestionId") = value
            End Set
        End Property

        Public Property IsSuccess As Boolean
            Get
                Return Me("IsSuccess")
            End Get
            Set(value As Boolean)
                Me("IsSuccess") = value
            End Set
        End Property

        Public Property QuestionRow As QuestionRow
            Get
                ' Returns Nothing when no Question row matches this row's key for the relation.
                Return Me.GetParentRow("FK_Question_TestResultDetail")
            End Get
            Set(value As QuestionRow)
                ' SetParentRow copies the question's key values into this row's columns for that
                ' relation; if the relation joins on QuestionId, assigning a question with
                ' QuestionId 12 sets this row's QuestionId to 12. The relation is taken by the
                ' same name the getter uses.
                Me.SetParentRow(value, Me.Table.ParentRelations("FK_Question_TestResultDetail"))
            End Set
        End Property
    End Class

    ' ---- UpdateInfo ----
    Public Class UpdateInfoDataTable
        Inherits TypedTableBase(Of UpdateInfoRow)

        Public Sub New()
            Me.TableName = "UpdateInfo"
        End Sub

        Public Sub RemoveUpdateInfoRow(row As UpdateInfoRow)
            ' Removes the row at once instead of marking it Deleted.
            Me.Rows.Remove(row)
        End Sub

        Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
            Return New UpdateInfoRow(builder)
        End Function

        Protected Overrides Function GetRowType() As Type
            Return GetType(UpdateInfoRow)
        End Function
    End Class

    Public Class UpdateInfoRow
        Inherits DataRow

        Friend Sub New(builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        ''' <summary>"x.y.z"</summary>
        Public Property Version As String
            Get
                Return Me("Version")
            End Get
            Set(value As String)
                Me("Version") = value
            End Set
        End Property

        Public Property FileName As String
            Get
                Return Me("FileName")
            End Get
            Set(value As String)
                Me("FileName") = value
            End Set
        End Property
    End Class

    ' ---- LastUpdate ----
    Public Class LastUpdateDataTable
        Inherits TypedTableBase(Of LastUpdateRow)

        Public Sub New()
            Me.TableName = "LastUpdate"
        End Sub

        Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
            Return New LastUpdateRow(builder)
        End Function

        Protected Overrides Function GetRowType() As Type
            Return GetType(LastUpdateRow)
        End Function
    End Class

    Public Class LastUpdateRow
        Inherits DataRow

        Friend Sub New(builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public Property ProgramFile As DateTime
            Get
                Return Me("ProgramFile")
            End Get
            Set(value As DateTime)
                Me("ProgramFile") = value
            End Set
        End Property
    End Class

End Class
