''' <summary>
''' Officeマネージャーが扱うアプリケーションの種別
''' </summary>
Public Enum ApplicationType
    ''' <summary>
    ''' Members without explicit values count from 0. DefaultExtension maps Word, Excel and
    ''' PowerPoint to their formats and lets Access2013 fall to its else case.
    ''' </summary>
    Word2013
    Excel2013
    PowerPoint2013
    Access2013
End Enum

''' <summary>
''' コースの対象アプリケーション
''' </summary>
Public Enum CourseApplication
    ''' <summary>
    ''' Unknown comes first, so an unset value (0) reads as Unknown.
    ''' </summary>
    Unknown
    Excel
    Word
    PowerPoint
    Access
End Enum

''' <summary>
''' 練習モードの採点結果画面で選ばれた次の操作。ToRetry、ToNext以外はアプリケーションを終了します。
''' </summary>
Public Enum NavigateOption
    ToRetry
    ToNext
    ''' <summary>
    ''' Any option other than ToRetry and ToNext ends the application.
    ''' </summary>
    ToExit
End Enum

''' <summary>
''' 成績詳細の問題ボタンの種別
''' </summary>
Public Enum QuestionButtonClickType
    Retry
    ViewAnswer
    ViewMovie
End Enum

''' <summary>
''' 問題文の階層。値はQuestionTask.ContentsLevelの値と同じです。
''' </summary>
Public Enum QuestionTaskLevel
    ''' <summary>
    ''' The explicit values start at 1, so a ContentsLevel of 0 matches no member.
    ''' </summary>
    Level1 = 1
    Level2 = 2
    Level3 = 3
End Enum

''' <summary>
''' 実行アセンブリのリソース名
''' </summary>
Public Enum ResourceNames
    MenuForm_Text
    InstructionsForm_Text
    ''' <summary>
    ''' FileUtility.GetQuestionFileInfo reads this resource as a comma-separated list of name
    ''' formats.
    ''' </summary>
    QuestionFileNameFormat
    InstructionBase
    ApplicationNames
    IsResultFileToBinaly
    UpdateInfoFileUrls
    FirstReleaseDate
End Enum

''' <summary>
''' 実行アセンブリのリソースにあるメッセージ名
''' </summary>
Public Enum MessageTypes
    ''' <summary>
    ''' The member names are the message names looked up in the entry assembly's resources.
    ''' </summary>
    MessageOfficeDialogIsOpen
    MessageOfficeDialogIsOpenAndTimeLimit
    MessageArrivedAtTimeLimit
    MessageArrivedAtTimeLimitWithDialogClose
    MessageTestFileUsed
    MessageIsAlreadyRunOfficeApplication
    MessageCouldNotEndOfficeApplication
End Enum

''' <summary>
''' 実行アセンブリのリソースにある画像名
''' </summary>
Public Enum ResourcePropertyName
    ''' <summary>
    ''' The resource name of the title image.
    ''' </summary>
    Title
End Enum
