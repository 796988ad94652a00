''' <summary>
''' Fills in the four AbstractSettingsWorker steps with empty bodies, so backup, removal and restore
''' change no PowerPoint settings.
''' </summary>
Public Class PowerPointSettingsWorker
    Inherits AbstractSettingsWorker

    Protected Overrides Sub BackupSettingsInner()
    End Sub

    Protected Overrides Sub RemoveBackupSettingsInner()
    End Sub

    Protected Overrides Sub RemoveSettingsInner()
    End Sub

    Protected Overrides Sub RestoreSettingsInner()
    End Sub

End Class
