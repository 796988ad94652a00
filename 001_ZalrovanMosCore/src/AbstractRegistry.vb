Imports System.Windows.Forms
Imports Microsoft.Win32
Imports System.Xml.XPath

''' <summary>
''' Wraps a single registry value under HKEY_CURRENT_USER. The subkey path is Key, the value name is
''' Name, and T is the type the value is read as. The Values methods use a different layout: they
''' treat "Key\Name" as a subkey and read or write all of its values as a dictionary.
''' </summary>
Public MustInherit Class AbstractRegistry(Of T)

    Private ReadOnly _key As String
    Private ReadOnly _name As String
    Private _value As T

    Public ReadOnly Property Key As String
        Get
            Return _key
        End Get
    End Property

    Public ReadOnly Property Name As String
        Get
            Return _name
        End Get
    End Property

    Public Sub New(ByVal key As String, ByVal name As String)
        _key = key
        _name = name
    End Sub

    ''' <summary>
    ''' Reports separately whether the subkey exists and whether the value exists, so that
    ''' SetRegistoryInfo can later restore exactly that state. Value stays the default of T when
    ''' either one is missing.
    ''' </summary>
    Public Function GetRegistoryInfo() As RegistoryInfo(Of T)
        Using regKey = Registry.CurrentUser.OpenSubKey(Me.Key)
            Dim isKeyExist = Not regKey Is Nothing
            ' AndAlso short-circuits, so GetValueNames is never called on a missing key. Contains
            ' is the LINQ version here, which makes the name match exact and case-sensitive.
            Dim isNameExist = (isKeyExist) AndAlso regKey.GetValueNames.Contains(Me.Name)

            Dim value As T = Nothing

            If isKeyExist AndAlso isNameExist Then
                ' GetValue returns Object, and the assignment converts it to T through late
                ' binding. A stored value of a kind that cannot convert to T throws at this point.
                value = regKey.GetValue(Me.Name)
            End If

            If isKeyExist Then
                regKey.Close()
            End If

            Return New RegistoryInfo(Of T)(isKeyExist, isNameExist, value)

        End Using
    End Function

    ''' <summary>
    ''' Undoes a snapshot from GetRegistoryInfo. With no key, the subkey is deleted; passing False
    ''' means no error if it is already gone, but it still throws if the subkey has child subkeys.
    ''' With a key but no name, only the value is removed. Otherwise the value is written, and the
    ''' key is created if needed.
    ''' </summary>
    Public Sub SetRegistoryInfo(ByVal info As RegistoryInfo(Of T))
        If Not info.HasKey Then
            Registry.CurrentUser.DeleteSubKey(Key, False)
        Else
            If Not info.HasName Then
                DeleteValue()
                Return
            End If

            SetValueToRegistry(info.Value)
        End If
    End Sub

    <Obsolete("Keyが無い場合、Nameが無い場合の両方でNothingが返ってくるため、レジストリのバックアップ→復元の際に判断ができない。GetRegistoryInfoを用いる事。")>
    Public Function GetValueByRegistry() As T
        Using regKey = Registry.CurrentUser.OpenSubKey(Me.Key)
            If regKey Is Nothing Then
                Return Nothing
            End If

            Dim value As T
            value = regKey.GetValue(Me.Name)
            regKey.Close()

            Return value
        End Using
    End Function

    ''' <summary>
    ''' Returns Nothing when the subkey "Key\Name" is missing, and an empty dictionary when it
    ''' exists but holds no values, so callers can tell the two cases apart. For example, Key
    ''' "Software\A" with Name "B" reads every value of "Software\A\B".
    ''' </summary>
    Public Function GetValuesByRegistry() As Dictionary(Of String, Object)
        Dim values As New Dictionary(Of String, Object)

        Dim keyName = String.Format("{0}\{1}", Key, Name)
        Using regKey = Registry.CurrentUser.OpenSubKey(keyName)
            If regKey Is Nothing Then
                Return Nothing
            End If

            For Each valueName As String In regKey.GetValueNames()
                values.Add(valueName, regKey.GetValue(valueName))
            Next

        End Using

        Return values
    End Function

    ''' <summary>
    ''' Opens the key for writing, or creates the full path with CreateSubKey when it is absent.
    ''' SetValue picks the registry kind from the runtime type of value, for example String as
    ''' REG_SZ and Integer as REG_DWORD.
    ''' </summary>
    Public Sub SetValueToRegistry(ByVal value As T)
        Using regKey = Registry.CurrentUser.OpenSubKey(Me.Key, True)
            If regKey Is Nothing Then
                Using cKey = Registry.CurrentUser.CreateSubKey(Me.Key)
                    cKey.SetValue(Me.Name, value)
                End Using
                Return
            End If

            regKey.SetValue(Me.Name, value)
        End Using
    End Sub

    ''' <summary>
    ''' Replaces the contents of "Key\Name": every existing value is deleted first, then the entries
    ''' of values are written. Passing Nothing clears an existing subkey but leaves the subkey
    ''' itself, and creates nothing when it is absent. Child subkeys are never touched.
    ''' </summary>
    Public Sub SetValuesToRegistry(ByVal values As Dictionary(Of String, Object))
        Dim value_collection As New Dictionary(Of String, Object)

        Dim keyName = String.Format("{0}\{1}", Key, Name)
        Using regKey = Registry.CurrentUser.OpenSubKey(keyName, True)
            If regKey Is Nothing Then
                If values Is Nothing Then
                    Return
                End If

                Using cKey = Registry.CurrentUser.CreateSubKey(keyName)
                    For Each value In values
                        cKey.SetValue(value.Key, value.Value)
                    Next
                End Using
                Return
            End If

            For Each valueName In regKey.GetValueNames
                regKey.DeleteValue(valueName, False)
            Next

            If values Is Nothing Then
                Return
            End If
            For Each value In values
                regKey.SetValue(value.Key, value.Value)
            Next

        End Using
    End Sub

    Public Sub DeleteKey()
        Using regKey = Registry.CurrentUser.OpenSubKey(Me.Key, True)
            If regKey Is Nothing Then
                Return
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Removes the value Name from Key. The False argument makes a missing value a silent no-op,
    ''' and a missing key returns early.
    ''' </summary>
    Public Sub DeleteValue()
        Using regKey = Registry.CurrentUser.OpenSubKey(Me.Key, True)
            If regKey Is Nothing Then
                Return
            Else
                regKey.DeleteValue(Me.Name, False)
            End If
        End Using
    End Sub

    Public Sub RemoveFromRegistry()
        Using regKey = Registry.CurrentUser.OpenSubKey(Me.Key, True)
            If regKey Is Nothing Then
                Return
            End If

            regKey.DeleteValue(Me.Name, False)
        End Using
    End Sub

    ''' <summary>
    ''' Clears every value of "Key\Name" but keeps the subkey and any child subkeys.
    ''' </summary>
    Public Sub RemoveFromRegistryValues()
        Dim keyName = String.Format("{0}\{1}", Key, Name)
        Using regKey = Registry.CurrentUser.OpenSubKey(keyName, True)
            If regKey Is Nothing Then
                Return
            End If

            For Each valueName As String In regKey.GetValueNames()
                regKey.DeleteValue(valueName, False)
            Next

        End Using
    End Sub

    ''' <summary>
    ''' Strips an accessor prefix from a member name, so "get_Volume" and "set_Volume" both become
    ''' "Volume". Any other name comes back unchanged. The prefix match is case-sensitive.
    ''' </summary>
    Protected Shared Function ToPropertyName(ByVal name As String) As String
        If name.StartsWith("get_") Then
            Return name.Substring(4)
        ElseIf name.StartsWith("set_") Then
            Return name.Substring(4)
        Else
            Return name
        End If
    End Function
End Class
