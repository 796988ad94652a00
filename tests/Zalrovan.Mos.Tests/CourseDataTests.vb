Imports Zalrovan.Mos.Access2013
Imports Zalrovan.Mos.Core

''' <summary>
''' The course's data as the program loads it, and the tasks it reaches from that data.
''' </summary>
Public Class CourseDataTests

    ''' <summary>
    ''' The test order comes from Sort, so the expected counts pair up by position: the first test
    ''' by Sort holds 36 questions, then 39, 34 and 39, for 148 in all. Every one of those questions
    ''' must then hold exactly one task, numbered 1, at Level1, with text that is not blank.
    ''' </summary>
    <Fact>
    Public Sub MasterDataHoldsTheFourTestsWithOneTaskPerQuestion()
        Using ds = DataSetUtility.GetDataSet()
            Dim counts = ds.Test.OrderBy(Function(t) t.Sort).Select(Function(t) t.GetQuestionRows().Count()).ToArray()
            Assert.Equal({36, 39, 34, 39}, counts)
            For Each q In ds.Question
                Dim tasks = q.GetQuestionTaskRows()
                Assert.Single(tasks)
                Assert.Equal(1, tasks(0).Number)
                Assert.Equal(QuestionTaskLevel.Level1, tasks(0).ContentsLevel)
                Assert.False(String.IsNullOrWhiteSpace(tasks(0).Contents))
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Every question must reach exactly one verifier. Its type name comes from the test's Sort and
    ''' the question number padded to two digits: Sort 1 and Number 5 give "Verifier1_05_01".
    ''' </summary>
    <Fact>
    Public Sub EveryQuestionReachesItsVerifierAndEveryStartupWorkerIsReached()
        Dim reached As New HashSet(Of String)
        Using ds = DataSetUtility.GetDataSet()
            For Each q In ds.Question
                Dim verifiers = VerifierFactory.GetVerifiers(q)
                Assert.Single(verifiers)
                Dim v = verifiers.Values.Single()
                Assert.NotNull(v)
                Assert.Equal(String.Format("Verifier{0}_{1:00}_01", q.TestRow.Sort, q.Number), v.GetType().Name)
                ' The worker's name is the verifier's without "_01", such as "StartupWorker1_05".
                ' A question may have no worker, and then Nothing is skipped.
                Dim worker = AssemblyUtility.GetStartupWorker(String.Format("StartupWorker{0}_{1:00}", q.TestRow.Sort, q.Number), Access15Manager.Instance)
                If worker IsNot Nothing Then reached.Add(worker.GetType().Name)
            Next
        End Using
        ' The names reached must match every concrete AbstractStartupWorker subclass except
        ' StartupWorkerAll. A worker class that no question's name reaches makes the sorted lists
        ' differ. The HashSet folds together questions that reach the same worker.
        Dim workers = GetType(StartupWorkerAll).Assembly.GetTypes().Where(Function(t) t.IsSubclassOf(GetType(AbstractStartupWorker)) AndAlso Not t.IsAbstract AndAlso t IsNot GetType(StartupWorkerAll)).Select(Function(t) t.Name)
        Assert.Equal(workers.OrderBy(Function(n) n), reached.OrderBy(Function(n) n))
    End Sub

    <Fact>
    Public Sub EveryResourceKeyTheCoreReadsIsPresent()
        ' Every name in the ResourceNames and MessageTypes enums, plus nine extra keys, must
        ' resolve to a non-empty string. Passing the key as the message names the missing one when
        ' the check fails.
        Dim manager As New Resources.ResourceManager("Zalrovan.Mos.Access2013.Resources", GetType(StartupWorkerAll).Assembly)
        Dim keys = [Enum].GetNames(GetType(ResourceNames)).Concat([Enum].GetNames(GetType(MessageTypes))).Concat(
            {"CourseApplicationExtension", "CourseName", "SuccessPoint", "FullPoint", "RealModeTimeLimit", "MovieFileNameFormat", "BaseColorName", "ResourcesForm_Text", "ResultImageForm_Text"})
        For Each key In keys
            Assert.False(String.IsNullOrEmpty(manager.GetString(key)), key)
        Next
        ' The extension must be exactly ".accdb". MosIcon and Title are read with GetObject, so
        ' they are not strings.
        Assert.Equal(".accdb", manager.GetString("CourseApplicationExtension"))
        Assert.NotNull(manager.GetObject("MosIcon"))
        Assert.NotNull(manager.GetObject("Title"))
    End Sub

    <Fact>
    Public Sub StoredResultLoadsBackWithItsDetails()
        Using ds = DataSetUtility.GetDataSet()
            Dim question = ds.Question.First()
            ' The result is built with one detail that points at the first question, then saved.
            ' SaveResultDataSet must report True before anything is reloaded.
            Dim result = ds.TestResult.NewTestResultRow()
            result.TestId = question.TestId
            result.IsSuccess = True
            result.Point = 750
            result.RequiredTime = TimeSpan.FromMinutes(12)
            result.TestDate = New DateTime(2026, 12, 1, 15, 30, 0)
            ds.TestResult.AddTestResultRow(result)
            Dim detail = ds.TestResultDetail.NewTestResultDetailRow()
            ' The detail is tied to its result through the id the result row holds once it has
            ' been added.
            detail.TestResultId = result.TestResultId
            detail.Number = 1
            detail.IsSuccess = True
            detail.QuestionRow = question
            ds.TestResultDetail.AddTestResultDetailRow(detail)
            Assert.True(DataSetUtility.SaveResultDataSet(ds))

            ' A second GetDataSet must find the row by its id with its values and its one detail.
            ' The test therefore fails if saving leaves the result only in the first data set.
            ' Single also asserts that no extra detail came back.
            Using loaded = DataSetUtility.GetDataSet()
                Dim back = loaded.TestResult.FindByTestResultId(result.TestResultId)
                Assert.Equal(750, back.Point)
                Assert.Equal(TimeSpan.FromMinutes(12), back.RequiredTime)
                Assert.Equal(question.QuestionId, back.GetTestResultDetailRows().Single().QuestionRow.QuestionId)
            End Using
        End Using
    End Sub
End Class
