''' <summary>
''' 試験中の設定を整える処理の基底。開始時に利用者の設定を退避してから試験用の値にし、
''' 終了時に退避した設定を戻してから退避分を破棄します。
''' </summary>
Public MustInherit Class AbstractSettingsWorker

    Public Sub InitializeSettings()
        ' The backup must come first; removing first would lose the user's own settings.
        BackupSettingsInner()
        RemoveSettingsInner()
    End Sub

    Public Sub FinalizeSettings()
        ' Restoring comes before the backup is deleted, so the backup is still there to restore
        ' from.
        RestoreSettingsInner()
        RemoveBackupSettingsInner()
    End Sub

    Protected MustOverride Sub BackupSettingsInner()
    Protected MustOverride Sub RemoveBackupSettingsInner()
    Protected MustOverride Sub RemoveSettingsInner()
    Protected MustOverride Sub RestoreSettingsInner()
End Class
