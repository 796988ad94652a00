''' <summary>
''' Keeps one shared set of ResultImageForm windows keyed by file full path, so callers can open,
''' close, bring forward and pause layout on them together. Activation of any window is forwarded
''' through the manager's own Activated event.
''' </summary>
Public Class ResultImageFormManager
#Region "Singleton"
    Private Shared _instance As New ResultImageFormManager

    Public Shared ReadOnly Property Instance As ResultImageFormManager
        Get
            Return _instance
        End Get
    End Property

    Private Sub New()
    End Sub
#End Region

    Private _parentForm As Form
    Private _forms As New Dictionary(Of String, ResultImageForm)

    Friend Property ParentForm As Form
        Get
            Return _parentForm
        End Get
        Set(value As Form)
            _parentForm = value
        End Set
    End Property

    Friend ReadOnly Property Forms As Dictionary(Of String, ResultImageForm)
        Get
            Return _forms
        End Get
    End Property

    Public Sub OpenAll(files As List(Of IO.FileInfo), location As Point, size As Size)
        ' Opening always starts from an empty set, so windows from an earlier call are disposed
        ' first.
        CloseAll()

        For Each file As IO.FileInfo In files

            Dim index As Integer = files.IndexOf(file)
            ' Windows cascade: each is 40 pixels further right and 40 pixels narrower than the one
            ' before, so index 2 sits at X+80 with width minus 80.
            Dim formLocation As New Point(location.X + 40 * index, location.Y)
            Dim resize As New Size(size.Width - 40 * index, size.Height)

            Dim f As New ResultImageForm
            AddHandler f.Activated, AddressOf Form_Activated
            f.Text = file.Name
            f.Show(_parentForm)
            f.Location = formLocation
            f.Size = resize
            f.BringToFront()
            f.Navigate(file)
            ' Two files with the same full path would make Add throw, since dictionary keys must
            ' be unique.
            _forms.Add(file.FullName, f)
        Next
    End Sub

    Public Sub CloseAll()
        For Each f As ResultImageForm In _forms.Values
            ' Close would only hide the form (ResultImageForm cancels UserClosing), so it is disposed.
            f.Dispose()
        Next
        _forms.Clear()
    End Sub

    Public Sub ResumeLayout()
        For Each f As ResultImageForm In _forms.Values
            f.ResumeLayout()
        Next
    End Sub

    Public Sub SuspendLayout()
        For Each f As ResultImageForm In _forms.Values
            f.SuspendLayout()
        Next
    End Sub

    Public Sub ShowFront(fullName As String)
        If Not _forms.ContainsKey(fullName) Then
            Return
        End If
        Dim form As ResultImageForm = _forms(fullName)
        ' A form that cannot take focus, such as a hidden one, is shown again under the parent. A
        ' minimized one has its first position and size reinstated before it is restored.
        If Not form.CanFocus Then
            form.Show(ParentForm)
        End If
        If form.WindowState = FormWindowState.Minimized Then
            form.InitializeFirstPositionAndSize()
            form.WindowState = FormWindowState.Normal
        End If
        form.BringToFront()
    End Sub

    Private Sub Form_Activated(sender As Object, e As EventArgs)
        RaiseEvent Activated(sender, e)
    End Sub

    Public Event Activated(sender As Object, e As EventArgs)
End Class
