''' <summary>
''' Backs up, overrides and restores two Access registry settings: the VBA warnings level and the
''' show-hidden-objects flag. It does this by filling in the four steps that AbstractSettingsWorker
''' leaves to subclasses.
''' </summary>
Public Class AccessSettingsWorker
    Inherits AbstractSettingsWorker
    ''' <summary>
    ''' VBAプロジェクトへのアクセス用コンフィグ値
    ''' </summary>
    Private Shared _vbaWarnings As Integer

    ''' <summary>
    '''    隠しオブジェクトの表示コンフィグ値
    ''' </summary>
    Private Shared _showHiddenObjects As Boolean

    ''' <summary>
    ''' The backup lives in Shared fields, so every instance shares one copy and a later backup
    ''' replaces an earlier one.
    ''' </summary>
    Protected Overrides Sub BackupSettingsInner()
        _vbaWarnings = AccessRegistryValue(Of Integer).VBAWarnings.GetValueByRegistry
        _showHiddenObjects = AccessRegistryValue(Of Boolean).ShowHiddenObjects.GetValueByRegistry
    End Sub

    Protected Overrides Sub RemoveBackupSettingsInner()
        _vbaWarnings = Nothing
        _showHiddenObjects = Nothing
    End Sub

    Protected Overrides Sub RemoveSettingsInner()
        AccessRegistryValue(Of Integer).VBAWarnings.SetValueToRegistry(1)
        AccessRegistryValue(Of Boolean).ShowHiddenObjects.SetValueToRegistry(False)
    End Sub

    Protected Overrides Sub RestoreSettingsInner()
        AccessRegistryValue(Of Integer).VBAWarnings.SetValueToRegistry(_vbaWarnings)
        AccessRegistryValue(Of Boolean).ShowHiddenObjects.SetValueToRegistry(_showHiddenObjects)
    End Sub

End Class
