''' <summary>
''' 試験の準備中・採点中に表示する待機フォーム
''' </summary>
''' <remarks>TestManager が専用スレッドで表示し、ProgressLabel に文言を設定します。</remarks>
Public Class ProgressForm

End Class
