Imports Microsoft.Win32

''' <summary>
'''     Accessのバージョン毎に対応
''' </summary>
Public Class Access2013RegistryValue(Of T)
    Inherits AbstractRegistry(Of T)

    ''' <summary>
    ''' The 15.0 segment is the Office 2013 version key, so these values apply only to Access 2013.
    ''' </summary>
    Private Const SettingsKey As String = "Software\Microsoft\Office\15.0\Access\Settings"
    Private Const SecurityKey As String = "Software\Microsoft\Office\15.0\Access\Security"

    ''' <summary>
    ''' Keyed by the normalized name only, not by key. A name under SettingsKey and SecurityKey
    ''' would share whichever instance was created first. Shared fields exist once per constructed
    ''' type, so each T has its own cache.
    ''' </summary>
    Private Shared values As New Dictionary(Of String, Access2013RegistryValue(Of T))
    Private Sub New(key As String, name As String)
        MyBase.New(key, name)
    End Sub
    Private Shared Function GetRegistryValue(name As String) _
        As Access2013RegistryValue(Of T)
        Return GetRegistryValue(SettingsKey, name)
    End Function
    Private Shared Function GetRegistryValue(key As String, name As String) _
        As Access2013RegistryValue(Of T)
        name = ToPropertyName(name)
        If Not values.ContainsKey(name) Then
            Dim a As New Access2013RegistryValue(Of T)(key, name)
            values.Add(name, a)
        End If
        Return values(name)
    End Function

    Public Shared ReadOnly Property VBAWarnings() As Access2013RegistryValue(Of T)
        Get
            ' The getter's own method name is passed on, so renaming this property changes the
            ' registry value name used.
            Return _
                GetRegistryValue(SecurityKey,
                Reflection.MethodBase.GetCurrentMethod().Name)
        End Get
    End Property

    Public Shared ReadOnly Property ShowHiddenObjects() As Access2013RegistryValue(Of T)
        Get
            Return GetRegistryValue(SettingsKey, "Show Hidden Objects")
        End Get
    End Property

End Class
