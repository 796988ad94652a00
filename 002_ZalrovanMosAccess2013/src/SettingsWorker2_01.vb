' Saves, clears and restores two Access registry values, the personal templates path and the
' recent templates list, through the AbstractSettingsWorker hooks. Backup must run before Restore.
' The saved values live in shared fields common to all instances.
Imports Zalrovan.Mos.Core

Public Class SettingsWorker2_01
    Inherits AbstractSettingsWorker

    '' バックアップする値

    Private Shared _value As String
    Private Shared _recentTemplates As Dictionary(Of String, Object)

    ''' <summary>
    ''' 指定されたレジストリをバックアップする。
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub BackupSettingsInner()
        ' A missing registry value comes back as Nothing here, and Restore uses that Nothing to
        ' decide whether to delete the path.
        _value = AccessRegistryValue(Of String).PersonalTemplatesAccess.GetValueByRegistry()
        _recentTemplates = AccessRegistryValue(Of Dictionary(Of String, Object)).RecentTemplates.GetValuesByRegistry()
    End Sub

    ''' <summary>
    ''' バックアップした値を削除する。
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub RemoveBackupSettingsInner()
        ' Only the templates list is cleared; _value keeps its backup.
        _recentTemplates = Nothing
    End Sub

    ''' <summary>
    ''' 指定されたレジストリの値を設定する。
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub RemoveSettingsInner()
        ' A default path is written only when none exists. For example, an ApplicationData folder
        ' of C:\Roaming yields C:\Roaming\Microsoft\Templates\Access. The recent list is replaced
        ' by an empty dictionary either way.
        If AccessRegistryValue(Of String).PersonalTemplatesAccess.GetValueByRegistry Is Nothing Then
            Dim newPath As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData, Environment.SpecialFolderOption.None), "Microsoft\Templates\Access")
            AccessRegistryValue(Of String).PersonalTemplatesAccess.SetValueToRegistry(newPath)
        End If
        AccessRegistryValue(Of Dictionary(Of String, Object)).RecentTemplates.SetValuesToRegistry(New Dictionary(Of String, Object))
    End Sub

    ''' <summary>
    ''' バックアップした値にレジストリを戻す。
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub RestoreSettingsInner()
        ' A path that was absent at backup is deleted again, undoing any default written during
        ' RemoveSettingsInner. A path that existed at backup is left as the registry now holds it.
        If _value Is Nothing Then
            AccessRegistryValue(Of String).PersonalTemplatesAccess.RemoveFromRegistry()
        End If
        ' A null or empty backup removes the values instead of writing an empty set.
        If _recentTemplates Is Nothing OrElse _recentTemplates.Count = 0 Then
            AccessRegistryValue(Of Dictionary(Of String, Object)).RecentTemplates.RemoveFromRegistryValues()
        Else
            AccessRegistryValue(Of Dictionary(Of String, Object)).RecentTemplates.SetValuesToRegistry(_recentTemplates)
        End If
    End Sub
End Class
