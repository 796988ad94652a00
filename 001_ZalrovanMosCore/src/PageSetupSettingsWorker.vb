''' <summary>
''' Backs up the nine Internet Explorer page setup registry values, overwrites them with fixed
''' defaults, and later writes the backup back; these are the four steps AbstractSettingsWorker
''' leaves to subclasses. Each value is read and written through the cached PageSetupRegistry
''' accessors, with String used for text and yes/no flags and Decimal for the four margins. The
''' backup is held per instance in RegistoryInfo fields rather than as raw values.
''' </summary>
Public Class PageSetupSettingsWorker
    Inherits AbstractSettingsWorker

    ''' <summary>
    ''' Flag values are stored in the registry as the text yes or no, not as booleans.
    ''' </summary>
    Private Const TrueValue As String = "yes"
    Private Const FalseValue As String = "no"

    ''' <summary>
    ''' 上部用ヘッダー
    ''' </summary>
    Private _header As RegistoryInfo(Of String)

    ''' <summary>
    ''' フッター
    ''' </summary>
    Private _footer As RegistoryInfo(Of String)

    ''' <summary>
    ''' 下余白
    ''' </summary>
    Private _marginBottom As RegistoryInfo(Of Decimal)

    ''' <summary>
    ''' 左余白
    ''' </summary>
    Private _marginLeft As RegistoryInfo(Of Decimal)

    ''' <summary>
    '''  右余白
    ''' </summary>
    Private _marginRight As RegistoryInfo(Of Decimal)

    ''' <summary>
    ''' 上余白
    ''' </summary>
    Private _marginTop As RegistoryInfo(Of Decimal)

    ''' <summary>
    ''' 背景色及び画像の印刷
    ''' </summary>
    Private _printBackground As RegistoryInfo(Of String)

    ''' <summary>
    ''' 用紙に合わせて印刷
    ''' </summary>
    Private _shrinkToFit As RegistoryInfo(Of String)

    ''' <summary>
    ''' フォント
    ''' </summary>
    Private _font As RegistoryInfo(Of String)

    ''' <summary>
    ''' Each accessor's type argument must match the one used in RemoveSettingsInner and
    ''' RestoreSettingsInner, since the Of String and Of Decimal instances are separate cached
    ''' objects.
    ''' </summary>
    Protected Overrides Sub BackupSettingsInner()
        _header = PageSetupRegistry(Of String).Header.GetRegistoryInfo
        _footer = PageSetupRegistry(Of String).Footer.GetRegistoryInfo
        _marginBottom = PageSetupRegistry(Of Decimal).MarginBottom.GetRegistoryInfo
        _marginLeft = PageSetupRegistry(Of Decimal).MarginLeft.GetRegistoryInfo
        _marginRight = PageSetupRegistry(Of Decimal).MarginRight.GetRegistoryInfo
        _marginTop = PageSetupRegistry(Of Decimal).MarginTop.GetRegistoryInfo
        _printBackground = PageSetupRegistry(Of String).PrintBackground.GetRegistoryInfo
        _shrinkToFit = PageSetupRegistry(Of String).ShrinkToFit.GetRegistoryInfo
        _font = PageSetupRegistry(Of String).Font.GetRegistoryInfo
    End Sub

    ''' <summary>
    ''' Dropping the backup does not touch the registry; it only means a later restore skips every
    ''' value.
    ''' </summary>
    Protected Overrides Sub RemoveBackupSettingsInner()
        _header = Nothing
        _footer = Nothing
        _marginBottom = Nothing
        _marginLeft = Nothing
        _marginRight = Nothing
        _marginTop = Nothing
        _printBackground = Nothing
        _shrinkToFit = Nothing
        _font = Nothing
    End Sub

    ''' <summary>
    ''' Writes fixed values whatever was backed up: empty header, footer and font, all four margins
    ''' at 0.75, and background printing and shrink-to-fit switched on.
    ''' </summary>
    Protected Overrides Sub RemoveSettingsInner()
        PageSetupRegistry(Of String).Header.SetValueToRegistry(String.Empty)
        PageSetupRegistry(Of String).Footer.SetValueToRegistry(String.Empty)
        PageSetupRegistry(Of Decimal).MarginBottom.SetValueToRegistry(0.75D)
        PageSetupRegistry(Of Decimal).MarginLeft.SetValueToRegistry(0.75D)
        PageSetupRegistry(Of Decimal).MarginRight.SetValueToRegistry(0.75D)
        PageSetupRegistry(Of Decimal).MarginTop.SetValueToRegistry(0.75D)
        PageSetupRegistry(Of String).PrintBackground.SetValueToRegistry(TrueValue)
        PageSetupRegistry(Of String).ShrinkToFit.SetValueToRegistry(TrueValue)
        PageSetupRegistry(Of String).Font.SetValueToRegistry(String.Empty)
    End Sub

    Protected Overrides Sub RestoreSettingsInner()
        ' Each field is restored only when it holds a backup. A field left Nothing, for example
        ' after RemoveBackupSettingsInner or with no prior backup, leaves the registry value as it
        ' is.
        If _header IsNot Nothing Then
            PageSetupRegistry(Of String).Header.SetRegistoryInfo(_header)
        End If
        If _footer IsNot Nothing Then
            PageSetupRegistry(Of String).Footer.SetRegistoryInfo(_footer)
        End If
        If _marginBottom IsNot Nothing Then
            PageSetupRegistry(Of Decimal).MarginBottom.SetRegistoryInfo(_marginBottom)
        End If
        If _marginLeft IsNot Nothing Then
            PageSetupRegistry(Of Decimal).MarginLeft.SetRegistoryInfo(_marginLeft)
        End If
        If _marginRight IsNot Nothing Then
            PageSetupRegistry(Of Decimal).MarginRight.SetRegistoryInfo(_marginRight)
        End If
        If _marginTop IsNot Nothing Then
            PageSetupRegistry(Of Decimal).MarginTop.SetRegistoryInfo(_marginTop)
        End If
        If _printBackground IsNot Nothing Then
            PageSetupRegistry(Of String).PrintBackground.SetRegistoryInfo(_printBackground)
        End If
        If _shrinkToFit IsNot Nothing Then
            PageSetupRegistry(Of String).ShrinkToFit.SetRegistoryInfo(_shrinkToFit)
        End If
        If _font IsNot Nothing Then
            PageSetupRegistry(Of String).Font.SetRegistoryInfo(_font)
        End If
    End Sub
End Class
