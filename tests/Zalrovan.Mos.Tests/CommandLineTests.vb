Imports System.Collections.ObjectModel
Imports System.Reflection
Imports Zalrovan.Mos.Core

''' <summary>
''' The start switches as TestManager reads them when a test starts: /Q n opens question n, /L path grades that file
''' in real mode. Each test starts the test for real through the stand-in and aborts it as 中断 does.
''' </summary>
Public Class CommandLineTests

    Private Shared Function StartWith(args As String(), makeContent As Func(Of MosDataSet, TestContent)) As FileInfo
        GetType(Core.Main).GetField("_commandLineArgs", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, New ReadOnlyCollection(Of String)(args))
        Dim ds = DataSetUtility.GetDataSet()
        Dim manager = TestManager.Instance
        manager.DataSource = ds
        manager.StartTest(makeContent(ds))
        Try
            Return Access15Manager.Instance.TargetFile
        Finally
            GetType(TestManager).GetMethod("AbortTest", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(manager, Nothing)
            GetType(Core.Main).GetField("_commandLineArgs", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, New ReadOnlyCollection(Of String)(New String() {}))
        End Try
    End Function

    <Fact>
    Public Sub QSwitchOpensTheNumberedQuestion()
        Dim opened = StartWith({"/Q", "3"}, Function(ds) New TestContent(TestMode.Practice, ds.Test.Single(Function(t) t.Sort = 1), ds.Genre.First(), ds))
        Assert.Equal("1_03.accdb", opened.Name)
    End Sub

    <Fact>
    Public Sub LSwitchGradesTheGivenFileInRealMode()
        ' A relative path: one that starts with "/" is taken for another switch.
        Dim answer = New FileInfo("answer-test2.accdb")
        Using ds = DataSetUtility.GetDataSet()
            FileUtility.GetTestFileInfo(ds.Test.Single(Function(t) t.Sort = 2)).CopyTo(answer.FullName, True)
        End Using
        Dim opened = StartWith({"/l", answer.Name}, Function(ds) New TestContent(TestMode.Real, ds.Test.Single(Function(t) t.Sort = 2), ds))
        Assert.Equal(answer.FullName, opened.FullName)
    End Sub
End Class
