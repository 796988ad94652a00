''' <summary>
''' 問題の解説動画を再生します。
''' </summary>
Public Class MovieUtility
    ''' <summary>
    ''' MovieFileNameFormat ({0}=テストのSort、{1}=問題番号2桁、データフォルダからの相対パス) の動画を
    ''' 関連付けられたプログラムで開きます。コースが動画を持たない場合は何もしません。
    ''' </summary>
    Public Shared Sub PlayMovie(question As MosDataSet.QuestionRow)
        ' Courses without a movie return here, before the movie file name format is even read.
        If Not AssemblyUtility.HasMovie() Then
            Return
        End If
        ' The question number is padded to two digits, so Sort 3 and question 7 fill the format
        ' with "3" and "07".
        Dim movieFile = FileUtility.GetSourceFileInfo(String.Format(AssemblyUtility.GetMovieFileNameFormat(), question.TestRow.Sort, question.Number.ToString("00")))
        ' Process.Start opens the path with whatever program the shell associates with its
        ' extension.
        Process.Start(movieFile.FullName)
    End Sub
End Class
