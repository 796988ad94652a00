Imports System.IO

''' <summary>
''' データセットの読み込みと保存
''' </summary>
''' <remarks>
''' The master data (tests, questions, tasks, groups, genres, sample images) ships as
''' Data\MosDataSet.xml beside the program; the results (TestResult, TestResultDetail) live in
''' their own file at FileUtility.ResultDataPath. Both go into one set.
''' </remarks>
Public Class DataSetUtility

    ''' <summary>マスターデータのファイル名(プログラムの Data フォルダ)</summary>
    Private Const MasterDataFileName As String = "MosDataSet.xml"

    ''' <summary>
    ''' マスターデータと保存済みの成績を読み込んだデータセットを返します。
    ''' </summary>
    Public Shared Function GetDataSet() As MosDataSet
        Dim ds As New MosDataSet
        ds.ReadXml(FileUtility.GetSourceFileInfo(MasterDataFileName).FullName, XmlReadMode.IgnoreSchema)
        If File.Exists(FileUtility.ResultDataPath) Then
            ds.ReadXml(FileUtility.ResultDataPath, XmlReadMode.IgnoreSchema)
        End If
        ds.AcceptChanges()
        Return ds
    End Function

    ''' <summary>
    ''' 成績(TestResult と TestResultDetail)だけを ResultDataPath に保存します。
    ''' </summary>
    ''' <returns>保存したとき True</returns>
    Public Shared Function SaveResultDataSet(ByVal ds As MosDataSet) As Boolean
        Using results As New MosDataSet
            ' The tests and questions the rows refer to are not written to this file.
            results.EnforceConstraints = False
            results.Merge(ds.TestResult)
            results.Merge(ds.TestResultDetail)
            results.WriteXml(FileUtility.ResultDataPath)
        End Using
        Return True
    End Function

    ''' <summary>
    ''' 成績1件の再現画面用に、その試験とサンプル画像(と問題群)だけのデータセットを作ります。
    ''' </summary>
    Public Shared Function GetResultImageDataSet(ByVal ds As MosDataSet, ByVal testResult As MosDataSet.TestResultRow) As MosDataSet
        Dim subset As New MosDataSet
        Dim test As MosDataSet.TestRow = testResult.TestRow
        subset.Test.ImportRow(test)
        For Each group As MosDataSet.QuestionGroupRow In test.GetQuestionGroupRows()
            subset.QuestionGroup.ImportRow(group)
        Next
        For Each image As MosDataSet.TestResultImageRow In test.GetTestResultImageRows()
            subset.TestResultImage.ImportRow(image)
        Next
        subset.TestResult.ImportRow(testResult)
        Return subset
    End Function

    ''' <summary>
    ''' 解答手順の HTML(AnswerMethod.xslt)の元になる、指定の問題とその試験・課題だけのデータセットを作ります。
    ''' </summary>
    Public Shared Function NewAnswerDataSet(ByVal ds As MosDataSet, ByVal questions As List(Of MosDataSet.QuestionRow)) As MosDataSet
        Dim answer As New MosDataSet
        ' Groups and genres are left out, so their keys are not checked.
        answer.EnforceConstraints = False
        For Each question As MosDataSet.QuestionRow In questions
            If answer.Test.FindByTestId(question.TestId) Is Nothing Then
                answer.Test.ImportRow(question.TestRow)
            End If
            answer.Question.ImportRow(question)
            For Each task As MosDataSet.QuestionTaskRow In question.GetQuestionTaskRows()
                answer.QuestionTask.ImportRow(task)
            Next
        Next
        Return answer
    End Function

End Class
