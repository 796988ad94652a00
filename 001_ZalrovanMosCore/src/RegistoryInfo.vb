''' <summary>
''' レジストリ値のバックアップ。キーと名前の有無も持つので、復元の際に削除と書き込みを区別できます。
''' </summary>
Public Class RegistoryInfo(Of T)
    ''' <summary>
    ''' These three fields are set only in the constructor and exposed read-only, so a stored backup
    ''' cannot change before it is restored.
    ''' </summary>
    Private ReadOnly _hasKey As Boolean
    Private ReadOnly _hasName As Boolean
    Private ReadOnly _value As T

    ''' <summary>
    ''' The values are stored exactly as given, with no check that hasName implies hasKey or that
    ''' value is present.
    ''' </summary>
    Public Sub New(hasKey As Boolean, hasName As Boolean, value As T)
        _hasKey = hasKey
        _hasName = hasName
        _value = value
    End Sub

    Public ReadOnly Property HasKey As Boolean
        Get
            Return _hasKey
        End Get
    End Property

    Public ReadOnly Property HasName As Boolean
        Get
            Return _hasName
        End Get
    End Property

    Public ReadOnly Property Value As T
        Get
            Return _value
        End Get
    End Property
End Class
