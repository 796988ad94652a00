''' <summary>
''' 問題の各課題を採点するVerifierを、名前 Verifier{テストのSort}_{問題番号2桁}_{課題番号2桁} で実行アセンブリから探します。
''' </summary>
Public Class VerifierFactory
    ''' <returns>課題ごとのVerifier。クラスが無い課題の値はNothing</returns>
    Public Shared Function GetVerifiers(question As MosDataSet.QuestionRow) As Dictionary(Of MosDataSet.QuestionTaskRow, AbstractVerifier)
        Dim verifiers As New Dictionary(Of MosDataSet.QuestionTaskRow, AbstractVerifier)
        For Each task In question.GetQuestionTaskRows()
            ' Every task gets a key, even when no verifier class is found for it.
            verifiers.Add(task, AssemblyUtility.GetVerifier(GetVerifierName(question, task)))
        Next
        Return verifiers
    End Function

    Private Shared Function GetVerifierName(question As MosDataSet.QuestionRow, task As MosDataSet.QuestionTaskRow) As String
        ' For example, Sort 2, question 5, task 12 gives "Verifier2_05_12"; Sort is not padded.
        Return String.Format("Verifier{0}_{1}_{2}", question.TestRow.Sort, question.Number.ToString("00"), task.Number.ToString("00"))
    End Function
End Class
