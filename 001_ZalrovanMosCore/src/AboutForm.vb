''' <summary>
''' 起動したプログラム(エントリアセンブリ)のバージョン情報を表示するフォーム
''' </summary>
Public Class AboutForm

    Private Sub AboutForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim info As FileVersionInfo = FileVersionInfo.GetVersionInfo(Reflection.Assembly.GetEntryAssembly().Location)
        Me.ProductLabel.Text = info.ProductName
        ' Only three parts of the assembly version are shown, e.g. 1.2.3 for 1.2.3.4.
        Me.VersionLabel.Text = String.Format("バージョン {0}", FileUtility.GetCurrentVersion())
        Me.CompanyLabel.Text = info.CompanyName
        Me.CopyrightLabel.Text = info.LegalCopyright
    End Sub

End Class
