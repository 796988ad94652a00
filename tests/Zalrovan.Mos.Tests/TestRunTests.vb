Imports System.Collections.ObjectModel
Imports System.Reflection
Imports Zalrovan.Mos.Core

''' <summary>
''' Tests started for real through TestManager and the Access stand-in, with the start switches as the program reads
''' them (/Q n opens question n; /L path grades that file in real mode), then aborted as 中断 does or graded as 採点 does.
''' </summary>
Public Class TestRunTests

    Private Shared Sub Invoke(name As String, ParamArray args As Object())
        GetType(TestManager).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(TestManager.Instance, args)
    End Sub

    Private Shared Sub SetArgs(ParamArray args As String())
        GetType(Core.Main).GetField("_commandLineArgs", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, New ReadOnlyCollection(Of String)(args))
    End Sub

    Private Shared Function Start(ds As MosDataSet, content As TestContent, ParamArray args As String()) As FileInfo
        SetArgs(args)
        TestManager.Instance.DataSource = ds
        TestManager.Instance.StartTest(content)
        SetArgs()
        Return Access15Manager.Instance.TargetFile
    End Function

    <Fact>
    Public Sub QSwitchOpensTheNumberedQuestion()
        Using ds = DataSetUtility.GetDataSet()
            Dim opened = Start(ds, New TestContent(TestMode.Practice, ds.Test.Single(Function(t) t.Sort = 1), ds.Genre.First(), ds), "/Q", "3")
            Invoke("AbortTest")
            Assert.Equal("1_03.accdb", opened.Name)
        End Using
    End Sub

    <Fact>
    Public Sub AnswerWindowNavigatesAfterTheQuestionEnds()
        Using ds = DataSetUtility.GetDataSet()
            Dim content = New TestContent(TestMode.Practice, ds.Test.Single(Function(t) t.Sort = 1), ds.Genre.First(), ds)
            Start(ds, content, "/Q", "1")
            Invoke("AbortTest")
            AnswerForm.Instance.DataSource = content.CurrentQuestion
            Assert.Equal("解答 - 問題 1", AnswerForm.Instance.Text)
        End Using
    End Sub

    <Fact>
    Public Sub RealModeGradesTheLFileAndStoresItsScore()
        ' A relative path: one that starts with "/" is taken for another switch.
        Dim answer = New FileInfo("Test1-answer.accdb")
        File.Copy(Path.Combine("Data", answer.Name), answer.FullName, True)
        Using ds = DataSetUtility.GetDataSet()
            Dim content = New TestContent(TestMode.Real, ds.Test.Single(Function(t) t.Sort = 1), ds)
            Assert.Equal(answer.FullName, Start(ds, content, "/l", answer.Name).FullName)
            Invoke("_command_MarkResultClicked", Nothing, EventArgs.Empty)

            Dim result = ds.TestResult.FindByTestResultId(content.TestResultId)
            Dim details = result.GetTestResultDetailRows()
            Assert.Equal(36, details.Count)
            Dim passed = details.Where(Function(d) d.IsSuccess).Count()
            Assert.InRange(passed, 30, 35)
            Assert.Equal(CInt(passed / 36 * 1000), result.Point)
            Assert.True(result.IsSuccess)
        End Using
    End Sub
End Class
