' Shows a result image in an embedded web browser. Like ResourcesForm, it records the first
' position and size set through ITileForm so that InitializeFirstPositionAndSize can restore them.
Imports System.IO
Public Class ResultImageForm : Implements ITileForm
    Private _firstLocation As Point
    Private _firstSize As Size
    Public Shadows Property Location As Point Implements ITileForm.Location
        Get
            Return MyBase.Location
        End Get
        Set(value As Point)
            _firstLocation = value
            MyBase.Location = value
        End Set
    End Property
    Public Shadows Property Size As Size Implements ITileForm.Size
        Get
            Return MyBase.Size
        End Get
        Set(value As Size)
            _firstSize = value
            MyBase.Size = value
        End Set
    End Property
    Sub New()
        MyBase.New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ApplyResources()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    Private Sub ApplyResources()
        Me.Text = AssemblyUtility.GetFormText(Me)
    End Sub

    Public Sub InitializeFirstPositionAndSize() Implements ITileForm.InitializeFirstPositionAndSize
        MyBase.Location = _firstLocation
        MyBase.Size = _firstSize
    End Sub
    Public Sub Navigate(file As FileInfo)
        ' Blanking first means a Nothing file leaves an empty page rather than the previous image.
        ImageWebBrowser.Navigate("about:blank")
        If file Is Nothing Then
            Exit Sub
        End If
        Dim filePath As String = file.FullName
        ImageWebBrowser.Navigate(filePath)
    End Sub

    Private Sub ResultImageForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' A user close only hides and minimizes the form so it can be shown again; closes for
        ' other reasons proceed.
        If e.CloseReason = CloseReason.UserClosing Then
            Visible = False
            Me.WindowState = FormWindowState.Minimized
            e.Cancel = True
        End If
    End Sub
End Class
