' Stand-in for the parts of the Office shared library (Microsoft.Office.Core, office.dll) that the Access course
' uses: there is no Office on this machine. Classes are Partial so the Excel/Word/PowerPoint stand-ins can add to them.

Namespace Microsoft.Office.Core

    Public Enum MsoTriState
        msoTrue = -1
        msoFalse = 0
        msoCTrue = 1
        msoTriStateToggle = -3
        msoTriStateMixed = -2
    End Enum

    Public Enum MsoAutomationSecurity
        msoAutomationSecurityLow = 1
        msoAutomationSecurityByUI = 2
        msoAutomationSecurityForceDisable = 3
    End Enum

    ''' <summary>
    ''' Ribbon commands and command bars of an application. For Access: toggle commands (PropertySheet, FieldList)
    ''' keep their pressed state in memory; FilePrintPreview shows the active form or report in print preview;
    ''' the "Relationship" bar is visible while the file records the relationships window as open.
    ''' </summary>
    Partial Public Class CommandBars
        Private ReadOnly _pressed As New Dictionary(Of String, Boolean)(StringComparer.OrdinalIgnoreCase)
        Friend AccessApplication As Microsoft.Office.Interop.Access.Application

        Public Function GetPressedMso(idMso As String) As Boolean
            Dim pressed As Boolean
            Return _pressed.TryGetValue(idMso, pressed) AndAlso pressed
        End Function

        Public Sub ExecuteMso(idMso As String)
            Select Case idMso
                Case "PropertySheet", "FieldList"
                    _pressed(idMso) = Not GetPressedMso(idMso)
                Case "FilePrintPreview"
                    Dim s = AccessApplication.OpenStore()
                    Dim active = s.Root.Elements("Open").LastOrDefault(Function(e) e.@Type = "Form" OrElse e.@Type = "Report")
                    If active IsNot Nothing Then s.MarkOpen(active.@Type, active.@Name, "Preview")
                Case "ApplicationOptionsDialog"
                    ' The options dialog would open and (in the exam) be closed at once: no state changes.
                Case Else
                    Throw New NotSupportedException("このコマンドはスタンドインでは実行できません: " & idMso)
            End Select
        End Sub

        Default Public ReadOnly Property Item(Index As Object) As CommandBar
            Get
                If AccessApplication IsNot Nothing AndAlso CStr(Index) = "Relationship" Then
                    Return New CommandBar(CStr(Index), AccessApplication.FilePath IsNot Nothing AndAlso
                                          AccessApplication.OpenStore().OpenEntry("Relationships", Nothing) IsNot Nothing)
                End If
                Throw New ArgumentException("コマンドバーが見つかりません: " & CStr(Index))
            End Get
        End Property
    End Class

    Partial Public Class CommandBar
        Public ReadOnly Property Name As String
        Public ReadOnly Property Visible As Boolean

        Friend Sub New(name As String, visible As Boolean)
            Me.Name = name
            Me.Visible = visible
        End Sub
    End Class

End Namespace
