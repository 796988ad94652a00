' Hands out one cached registry-value object per setting name, each bound to an Access Settings or
' Security key under the Office version segment that Has2013 selects. Every public property goes
' through GetRegistryValue, so repeated reads return the same instance. The key is fixed when a
' name is first requested, so Has2013 must be set before then.
Imports Microsoft.Win32

''' <summary>
'''     Accessのバージョン毎に対応
''' </summary>
Public Class AccessRegistryValue(Of T)
    Inherits AbstractRegistry(Of T)

    ''' <summary>
    ''' False when only Access 2016 is installed: the keys then take its 16.0 version segment instead of
    ''' Office 2013's 15.0. Each closed type holds its own flag.
    ''' </summary>
    Public Shared Property Has2013 As Boolean = True

    Private Shared ReadOnly Property SettingsKey As String
        Get
            Return String.Format("Software\Microsoft\Office\{0}\Access\Settings", If(Has2013, "15.0", "16.0"))
        End Get
    End Property
    Private Shared ReadOnly Property SecurityKey As String
        Get
            Return String.Format("Software\Microsoft\Office\{0}\Access\Security", If(Has2013, "15.0", "16.0"))
        End Get
    End Property

    ''' <summary>
    ''' Keyed by the name after ToPropertyName; each closed generic type has its own dictionary.
    ''' </summary>
    Private Shared values As New Dictionary(Of String, AccessRegistryValue(Of T))
    Private Sub New(key As String, name As String)
        MyBase.New(key, name)
    End Sub
    Private Shared Function GetRegistryValue(name As String) _
        As AccessRegistryValue(Of T)
        Return GetRegistryValue(SettingsKey, name)
    End Function
    Private Shared Function GetRegistryValue(key As String, name As String) _
        As AccessRegistryValue(Of T)
        name = ToPropertyName(name)
        ' On a repeat request the first instance is kept, even if the key passed now differs.
        If Not values.ContainsKey(name) Then
            Dim a As New AccessRegistryValue(Of T)(key, name)
            values.Add(name, a)
        End If
        Return values(name)
    End Function

    Public Shared ReadOnly Property VBAWarnings() As AccessRegistryValue(Of T)
        Get
            ' Passes the getter's own method name, get_VBAWarnings, which goes through
            ' ToPropertyName like every other name.
            Return _
                GetRegistryValue(SecurityKey,
                Reflection.MethodBase.GetCurrentMethod().Name)
        End Get
    End Property

    Public Shared ReadOnly Property ShowHiddenObjects() As AccessRegistryValue(Of T)
        Get
            ' Names with spaces are passed as written and still pass through ToPropertyName.
            Return GetRegistryValue(SettingsKey, "Show Hidden Objects")
        End Get
    End Property

    Public Shared ReadOnly Property PersonalTemplatesAccess() As AccessRegistryValue(Of T)
        Get
            Return GetRegistryValue(SettingsKey, "Personal Templates")
        End Get
    End Property

    Public Shared ReadOnly Property RecentTemplates() As AccessRegistryValue(Of T)
        Get
            Return GetRegistryValue(SettingsKey, "Recent Templates")
        End Get
    End Property

End Class
