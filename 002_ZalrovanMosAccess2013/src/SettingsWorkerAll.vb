' Saves two Access settings, forces them to fixed values, and later writes the saved values back.
' The values are held in shared fields between the hook calls.
Imports Zalrovan.Mos.Core

''' <summary>
''' 全模擬試験向けのレジストリをバックアップするクラス。
''' </summary>
''' <remarks></remarks>
Public Class SettingsWorkerAll
    Inherits AbstractSettingsWorker

    '' バックアップする値

    Private Shared _vbaWarnings As Integer
    Private Shared _showHiddenObjects As Boolean

    ''' <summary>
    ''' 指定されたレジストリをバックアップする。
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub BackupSettingsInner()
        _vbaWarnings = AccessRegistryValue(Of Integer).VBAWarnings.GetValueByRegistry()
        _showHiddenObjects = AccessRegistryValue(Of Boolean).ShowHiddenObjects.GetValueByRegistry()
    End Sub

    ''' <summary>
    ''' バックアップした値を削除する。
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub RemoveBackupSettingsInner()
        ' Assigning Nothing to these value types gives 0 and False. A Restore after this therefore
        ' writes 0 and False rather than the saved values.
        _vbaWarnings = Nothing
        _showHiddenObjects = Nothing
    End Sub

    ''' <summary>
    ''' 指定されたレジストリの値を設定する。
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub RemoveSettingsInner()
        ' These fixed values are written regardless of what was backed up.
        AccessRegistryValue(Of Integer).VBAWarnings.SetValueToRegistry(1)
        AccessRegistryValue(Of Boolean).ShowHiddenObjects.SetValueToRegistry(False)
    End Sub

    ''' <summary>
    ''' バックアップした値にレジストリを戻す。
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub RestoreSettingsInner()
        AccessRegistryValue(Of Integer).VBAWarnings.SetValueToRegistry(_vbaWarnings)
        AccessRegistryValue(Of Boolean).ShowHiddenObjects.SetValueToRegistry(_showHiddenObjects)
    End Sub
End Class
