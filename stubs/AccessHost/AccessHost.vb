' Stand-in for the Microsoft Access program (MSACCESS.EXE): there is no Office on this machine. Started with a database
' file of the Access stand-in's XML format, it shows a window titled "<file name> - Access" listing the file's tables,
' queries, forms and reports, as read when it opens. Closing the window ends the process.
Imports System.IO

Public Module Program
    Public Sub Main(args As String())
        Application.EnableVisualStyles()
        Dim form As New Form With {.Width = 640, .Height = 480, .Text = "Access"}
        Dim list As New ListBox With {.Dock = DockStyle.Fill}
        form.Controls.Add(list)
        If args.Length > 0 Then
            Dim file As New FileInfo(args(0))
            form.Text = file.Name & " - Access"
            Dim root = XDocument.Load(file.FullName).Root
            For Each kind In {"Table", "Query", "Form", "Report"}
                For Each e In root.Elements(kind)
                    list.Items.Add(kind & ": " & e.@Name)
                Next
            Next
        End If
        Application.Run(form)
    End Sub
End Module
