''' <summary>
''' Holds the state of one test session: its mode, test row, data source, ordered question list and
''' position in that list. The constructors either leave the list unset until RefreshQuestions
''' builds it, wrap a single question, or gather a genre's questions for the test. Moving between
''' questions goes through CurrentQuestionIndex, whose setter raises QuestionIndexChanged.
''' </summary>
Public Class TestContent
    ' Fields...
    Private ReadOnly _testMode As TestMode
    Private ReadOnly _testRow As MosDataSet.TestRow
    Private ReadOnly _dataSource As MosDataSet
    Private _questions As List(Of MosDataSet.QuestionRow)
    Private _currentQuestionIndex As Integer = 0
    Private ReadOnly _isNeedRefresh As Boolean

    Private _resultImages As New List(Of Image)

    ' Properties-Mode...
    Public ReadOnly Property TestMode() As TestMode
        Get
            Return _testMode
        End Get
    End Property

    Public ReadOnly Property TestRow() As MosDataSet.TestRow
        Get
            Return _testRow
        End Get
    End Property

    Public Property TestResultId() As Integer

    ' Properties-DataSource...
    Public ReadOnly Property DataSource() As MosDataSet
        Get
            Return _dataSource
        End Get
    End Property

    Public ReadOnly Property Questions() As List(Of MosDataSet.QuestionRow)
        Get
            Return _questions
        End Get
    End Property

    ' Properties-Question...
    Public ReadOnly Property CurrentQuestion() As MosDataSet.QuestionRow
        Get
            ' Throws if the index is outside the list, and fails while Questions is still Nothing,
            ' as after the first constructor before RefreshQuestions.
            Return Questions(CurrentQuestionIndex)
        End Get
    End Property

    Public Property CurrentQuestionIndex() As Integer
        Get
            Return _currentQuestionIndex
        End Get
        Set(value As Integer)
            _currentQuestionIndex = value
            RaiseEvent QuestionIndexChanged(Me, New EventArgs)
        End Set
    End Property

    Public Property CurrentQuestionFile() As IO.FileInfo

    ' Properties-Status...
    Public ReadOnly Property IsNeedRefresh() As Boolean
        Get
            Return _isNeedRefresh
        End Get
    End Property

    Public ReadOnly Property CurrentIsLastQuestion() As Boolean
        Get
            ' With five questions only index 4 counts as last; an empty list never does.
            If _currentQuestionIndex + 1 <> Questions.Count Then
                Return False
            End If
            Return True
        End Get
    End Property

    Public ReadOnly Property IsRetryMode() As Boolean
        Get
            ' Retry mode needs both Practice mode and more than one question, so a single-question
            ' session never retries.
            Return 1 < Questions.Count AndAlso TestMode = TestMode.Practice
        End Get
    End Property


    Public ReadOnly Property ResultImages() As List(Of Image)
        Get
            Return _resultImages
        End Get
    End Property

    ' Methods... (New)
    ''' <summary>
    ''' コンストラクタ...
    ''' </summary>
    ''' <param name="testMode"></param>
    ''' <param name="testRow"></param>
    ''' <param name="dataSource"></param>
    Public Sub New(
            testMode As TestMode,
            testRow As MosDataSet.TestRow, dataSource As MosDataSet
            )

        _testMode = testMode
        _testRow = testRow
        _dataSource = dataSource
        ' This constructor builds no question list, so callers must call RefreshQuestions before
        ' reading Questions or CurrentQuestion; it always flags a refresh as needed.
        _isNeedRefresh = True
    End Sub

    Public Sub New(
            testMode As TestMode,
            questionRow As MosDataSet.QuestionRow, dataSource As MosDataSet, Optional isNeedRefresh As Boolean = True
            )

        _testMode = testMode
        ' The test row is taken from the question itself, making the session a one-question list.
        _testRow = questionRow.TestRow
        _dataSource = dataSource
        _questions = New List(Of MosDataSet.QuestionRow)
        _questions.Add(questionRow)
        _isNeedRefresh = isNeedRefresh
    End Sub

    ''' <summary>
    ''' コンストラクタ...
    ''' </summary>
    Public Sub New(
            testMode As TestMode,
            testRow As MosDataSet.TestRow, genreRow As MosDataSet.GenreRow, dataSource As MosDataSet, Optional isNeedRefresh As Boolean = True
            )

        _testMode = testMode
        _testRow = testRow
        _dataSource = dataSource

        _questions = New List(Of MosDataSet.QuestionRow)
        For Each row As MosDataSet.QuestionRow In genreRow.GetQuestionRows
            ' Only questions belonging to this test are kept and duplicates are dropped. The
            ' result is then sorted by QuestionNumberCompare rather than left in the genre's
            ' order.
            If row.TestId <> testRow.TestId Then
                Continue For
            End If
            If Not _questions.Contains(row) Then
                _questions.Add(row)
            End If
        Next
        _questions.Sort(New MosDataSet.QuestionNumberCompare)

        _isNeedRefresh = isNeedRefresh
    End Sub

    Public Sub RefreshQuestions()
        _questions = MakeQuestions()
        ' The index is reset through the field, not the property, so QuestionIndexChanged is not
        ' raised here.
        _currentQuestionIndex = 0
    End Sub

    ''' <summary>
    ''' 問な一覧を作成
    ''' </summary>
    ''' <returns></returns>
    Private Function MakeQuestions() As List(Of MosDataSet.QuestionRow)
        Dim questionList As New List(Of MosDataSet.QuestionRow)

        If _testRow.IsRandamTest Then

            Dim indexList As New List(Of Integer)
            ' Random tests draw QuestionCount distinct row indexes from the whole Question table,
            ' not just this test's rows, retrying until an unused index turns up. Next's upper
            ' bound is exclusive, so indexes run 0 to Count-1. QuestionCount must not exceed the
            ' table's row count, or no unused index remains.
            For n As Integer = 1 To _testRow.QuestionCount
                Dim r As New Random
                Dim index As Integer
                Do
                    index = r.Next(0, DataSource.Question.Count)
                    If Not indexList.Contains(index) Then
                        indexList.Add(index)
                        Exit Do
                    End If
                Loop
                Dim q As MosDataSet.QuestionRow = DataSource.Question.Rows(index)
                questionList.Add(q)
            Next
        Else
            ' Fixed tests use the test's own question rows in the order GetQuestionRows returns
            ' them, without sorting.
            For Each q As MosDataSet.QuestionRow In _testRow.GetQuestionRows
                questionList.Add(q)
            Next
        End If
        Return questionList
    End Function

    Public Event QuestionIndexChanged(sender As Object, e As EventArgs)
End Class
