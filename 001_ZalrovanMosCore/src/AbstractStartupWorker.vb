''' <summary>
''' 問題を開いた直後に、Officeの表示を問題の開始状態にする処理の基底
''' </summary>
Public MustInherit Class AbstractStartupWorker
    ''' <summary>
    ''' Nothing until a caller assigns it.
    ''' </summary>
    Public Property OfficeManager As AbstractOfficeManager

    Public MustOverride Sub InitializeStartup()
End Class
