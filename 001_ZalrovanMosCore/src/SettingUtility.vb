''' <summary>
''' 利用者の設定。コース側が起動時に値を入れ、値が変わるとValueChangedで保存を依頼します。
''' </summary>
Public Class SettingUtility
    ''' <summary>
    ''' A single shared instance is created when the class is first used, and the private
    ''' constructor stops any other, so every caller and every ValueChanged subscriber works with
    ''' these same values.
    ''' </summary>
    Private Shared ReadOnly _instance As New SettingUtility

    Private _settingsButtonVisible As Boolean
    Private _resultDatSavePath As String
    Private _userName As String
    Private _lastUpdateVersion As String

    ''' <summary>設定が変わったとき発生します。key は設定名、value は新しい値の文字列。</summary>
    Public Event ValueChanged(key As String, value As String)

    Private Sub New()
    End Sub

    Public Shared ReadOnly Property Instance As SettingUtility
        Get
            Return _instance
        End Get
    End Property

    Public Property SettingsButton_Visible As Boolean
        Get
            Return _settingsButtonVisible
        End Get
        Set(value As Boolean)
            ' Assigning the value already held returns early and raises no event, so subscribers
            ' only save real changes; the event text is Boolean.ToString, that is "True" or
            ' "False".
            If _settingsButtonVisible = value Then Return
            _settingsButtonVisible = value
            RaiseEvent ValueChanged("SettingsButton_Visible", value.ToString())
        End Set
    End Property

    ''' <summary>成績データの保存先フォルダ。空の場合は既定の場所</summary>
    Public Property ResultDatSavePath As String
        Get
            Return _resultDatSavePath
        End Get
        Set(value As String)
            ' Shared String.Equals accepts Nothing on either side and compares case-sensitively;
            ' Nothing and an empty string count as different, so setting "" after Nothing still
            ' raises ValueChanged.
            If String.Equals(_resultDatSavePath, value) Then Return
            _resultDatSavePath = value
            RaiseEvent ValueChanged("ResultDatSavePath", value)
        End Set
    End Property

    Public Property UserName As String
        Get
            Return _userName
        End Get
        Set(value As String)
            If String.Equals(_userName, value) Then Return
            _userName = value
            RaiseEvent ValueChanged("UserName", value)
        End Set
    End Property

    Public Property LastUpdateVersion As String
        Get
            Return _lastUpdateVersion
        End Get
        Set(value As String)
            If String.Equals(_lastUpdateVersion, value) Then Return
            _lastUpdateVersion = value
            RaiseEvent ValueChanged("LastUpdateVersion", value)
        End Set
    End Property
End Class
