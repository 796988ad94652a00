''' <summary>
''' Sets a Windows Forms button's background to the assembly's base color, and its hover and pressed
''' colors to the base sub color.
''' </summary>
Public Class FormUtility

    Public Shared Sub ApplyResourcesColorToFlatButton(button As System.Windows.Forms.Button)
        With button
            .BackColor = AssemblyUtility.GetBaseColor(Nothing)

            With .FlatAppearance
                ' Hover and pressed states get the same color, so pressing looks no different from
                ' hovering.
                .MouseDownBackColor = AssemblyUtility.GetBaseSubColor()
                .MouseOverBackColor = AssemblyUtility.GetBaseSubColor()
            End With
        End With
    End Sub

End Class
