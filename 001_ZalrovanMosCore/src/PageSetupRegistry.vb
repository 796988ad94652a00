''' <summary>
''' Gives typed, cached access to page setup values under the Internet Explorer PageSetup registry
''' key. Each named property goes through GetRegistryValue, which hands back one shared instance per
''' normalized value name, so repeated calls such as Header return the same object. Because the
''' constructor is private, instances come only from that cache.
''' </summary>
Public Class PageSetupRegistry(Of T)
    Inherits AbstractRegistry(Of T)

    Private Const PageSetupKey As String = "Software\Microsoft\Internet Explorer\PageSetup"

    ''' <summary>
    ''' Shared members of a generic class exist once per constructed type, so PageSetupRegistry(Of
    ''' String) and PageSetupRegistry(Of Decimal) keep separate caches.
    ''' </summary>
    Private Shared values As New Dictionary(Of String, PageSetupRegistry(Of T))
    Private Sub New(key As String, name As String)
        MyBase.New(key, name)
    End Sub
    Private Shared Function GetRegistryValue(name As String) _
        As PageSetupRegistry(Of T)
        Return GetRegistryValue(PageSetupKey, name)
    End Function
    Private Shared Function GetRegistryValue(key As String, name As String) _
        As PageSetupRegistry(Of T)
        ' The name is normalized before lookup so the cache key matches the name the instance is
        ' built with. Entries are keyed by name alone, so a later call with the same name and a
        ' different key returns the first instance.
        name = ToPropertyName(name)
        If Not values.ContainsKey(name) Then
            Dim a As New PageSetupRegistry(Of T)(key, name)
            values.Add(name, a)
        End If
        Return values(name)
    End Function

    Public Shared ReadOnly Property Header() As PageSetupRegistry(Of T)
        Get
            Return GetRegistryValue("header")
        End Get
    End Property

    Public Shared ReadOnly Property Footer() As PageSetupRegistry(Of T)
        Get
            Return GetRegistryValue("footer")
        End Get
    End Property

    Public Shared ReadOnly Property MarginBottom() As PageSetupRegistry(Of T)
        Get
            Return GetRegistryValue("margin_bottom")
        End Get
    End Property

    Public Shared ReadOnly Property MarginLeft() As PageSetupRegistry(Of T)
        Get
            Return GetRegistryValue("margin_left")
        End Get
    End Property

    Public Shared ReadOnly Property MarginRight() As PageSetupRegistry(Of T)
        Get
            Return GetRegistryValue("margin_right")
        End Get
    End Property

    Public Shared ReadOnly Property MarginTop() As PageSetupRegistry(Of T)
        Get
            Return GetRegistryValue("margin_top")
        End Get
    End Property

    Public Shared ReadOnly Property PrintBackground() As PageSetupRegistry(Of T)
        Get
            Return GetRegistryValue("Print_Background")
        End Get
    End Property

    Public Shared ReadOnly Property ShrinkToFit() As PageSetupRegistry(Of T)
        Get
            Return GetRegistryValue("Shrink_To_Fit")
        End Get
    End Property

    Public Shared ReadOnly Property Font() As PageSetupRegistry(Of T)
        Get
            Return GetRegistryValue("font")
        End Get
    End Property
End Class
