' Opens Access objects (tables, queries, forms, reports and the Relationships window) in a chosen
' view for the startup workers that derive from this class, all through the DoCmd of the
' application reached via Access15Manager. The public wrappers fix the view and delegate to a
' private OpenTable, OpenQuery, OpenForm or OpenReport. The Design-view wrappers then set Office
' panes to the requested visibility. Each COM object fetched for a step is handed to
' ComObjectRelease in a Finally block, so release also happens when Access raises an error.
' DeleteColumn removes a table field through DAO instead of DoCmd.
Imports Microsoft.Office.Interop
Imports Zalrovan.Mos.Core
Imports DAO = Microsoft.Office.Interop.Access.Dao

Public MustInherit Class AbstractAccessStartupWorker
    Inherits AbstractStartupWorker

    ''' <summary>
    ''' Casts the base OfficeManager on every read. DirectCast throws InvalidCastException if the
    ''' base holds another manager type, so every helper below depends on it being an
    ''' Access15Manager.
    ''' </summary>
    Public ReadOnly Property Access15Manager As Access15Manager
        Get
            Return DirectCast(MyBase.OfficeManager, Access15Manager)
        End Get
    End Property

#Region "Open Support"
    Protected Sub OpenTableWithDataView(tableName As String)
        OpenTable(tableName, Access.AcView.acViewNormal)
    End Sub

    Protected Sub OpenNewTableWithDesignView()
        Dim command As Access.DoCmd = Nothing
        Try
            command = Access15Manager.Application.DoCmd
            command.RunCommand(Access.AcCommand.acCmdNewObjectDesignTable)
        Finally
            Core.Access15Manager.ComObjectRelease(command)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the table in Design view and then makes the property sheet match isShownPropertySheet.
    ''' GetPressedMso reports the pane's current toggle state and ExecuteMso flips it, so the pane
    ''' is toggled only on a mismatch. Example: the pane is shown (True) and the default False is
    ''' requested, so it is toggled off. If the pane is hidden and False is requested, nothing is
    ''' executed.
    ''' </summary>
    Protected Sub OpenTableWithDesignView(tableName As String, Optional isShownPropertySheet As Boolean = False)
        OpenTable(tableName, Access.AcView.acViewDesign)
        Dim command As Microsoft.Office.Core.CommandBars = Nothing
        Try
            command = Access15Manager.Application.CommandBars
            Dim ret As Boolean = command.GetPressedMso("PropertySheet")
            If ret <> isShownPropertySheet Then
                command.ExecuteMso("PropertySheet")
            End If
        Finally
            Core.Access15Manager.ComObjectRelease(command)
        End Try
    End Sub

    ''' <summary>
    ''' The data mode uses this class's own AcOpenDataMode enum, and CType converts it by underlying
    ''' integer. The order of that enum's members therefore decides the mode Access receives. The
    ''' wrappers shown only ever pass the default acEdit.
    ''' </summary>
    Private Sub OpenTable(tableName As String, view As Access.AcView, Optional acEdit As AcOpenDataMode = AcOpenDataMode.acEdit)
        Dim command As Access.DoCmd = Nothing
        Try
            command = Access15Manager.Application.DoCmd
            command.OpenTable(tableName, view, CType(acEdit, Access.AcOpenDataMode))
        Finally
            Core.Access15Manager.ComObjectRelease(command)
        End Try
    End Sub

    Protected Sub OpenQueryWithDataView(queryName As String)
        OpenQuery(queryName, Access.AcView.acViewNormal)
    End Sub
    ''' <summary>
    ''' Uses the same property-sheet check-and-toggle as the table Design view.
    ''' </summary>
    Protected Sub OpenQueryWithDesignView(queryName As String, Optional isShownPropertySheet As Boolean = False)
        OpenQuery(queryName, Access.AcView.acViewDesign)
        Dim command As Microsoft.Office.Core.CommandBars = Nothing
        Try
            command = Access15Manager.Application.CommandBars
            Dim ret As Boolean = command.GetPressedMso("PropertySheet")
            If ret <> isShownPropertySheet Then
                command.ExecuteMso("PropertySheet")
            End If
        Finally
            Core.Access15Manager.ComObjectRelease(command)
        End Try
    End Sub

    ''' <summary>
    ''' Queries are always opened with acEdit; unlike OpenTable there is no mode parameter.
    ''' </summary>
    Private Sub OpenQuery(queryName As String, view As Access.AcView)
        Dim command As Access.DoCmd = Nothing
        Try
            command = Access15Manager.Application.DoCmd
            command.OpenQuery(queryName, view, Access.AcOpenDataMode.acEdit)
        Finally
            Core.Access15Manager.ComObjectRelease(command)
        End Try
    End Sub

    Protected Sub OpenFormWithLayoutView(formName As String)
        OpenForm(formName, Access.AcView.acViewLayout)
    End Sub

    Protected Sub OpenFormWithLayoutView(formName As String, subFormName As String)
        OpenForm(formName, Access.AcView.acViewLayout, subFormName)
    End Sub

    ''' <summary>
    ''' Syncs the property sheet and then the field list, each checked and toggled independently.
    ''' With both defaults False, both panes end up hidden.
    ''' </summary>
    Protected Sub OpenFormWithDesignView(formName As String, Optional isShownPropertySheet As Boolean = False, Optional isShownFieldList As Boolean = False)
        OpenForm(formName, Access.AcView.acViewDesign)
        Dim command As Microsoft.Office.Core.CommandBars = Nothing
        Try
            command = Access15Manager.Application.CommandBars
            Dim ret As Boolean = command.GetPressedMso("PropertySheet")
            If ret <> isShownPropertySheet Then
                command.ExecuteMso("PropertySheet")
            End If
            ret = command.GetPressedMso("FieldList")
            If ret <> isShownFieldList Then
                command.ExecuteMso("FieldList")
            End If
        Finally
            Core.Access15Manager.ComObjectRelease(command)
        End Try
    End Sub

    Protected Sub OpenFormWithPrintView(formName As String)
        OpenForm(formName, Access.AcView.acViewPreview)
    End Sub

    ''' <summary>
    ''' Reaches Form view in three steps. It opens the form in Design view, which also hides the
    ''' property sheet and field list. It closes the form with acSaveNo, so nothing is saved from
    ''' the design session. It then reopens the form in normal view.
    ''' </summary>
    Protected Sub OpenFormWithFormView(formName As String)
        OpenFormWithDesignView(formName)
        Access15Manager.CloseForm(formName, Access.AcCloseSave.acSaveNo)
        OpenForm(formName, Access.AcView.acViewNormal)
    End Sub

    Private Sub OpenForm(formName As String, view As Access.AcView)
        OpenForm(formName, view, Nothing)
    End Sub

    ''' <summary>
    ''' Opens the form with its own property settings for data mode, in a normal window. The AcView
    ''' value is cast straight to AcFormView by integer, so the two enums must agree for the views
    ''' passed here (normal, design, preview and layout).
    ''' </summary>
    Private Sub OpenForm(formName As String, view As Access.AcView, subFormName As String)
        Dim command As Access.DoCmd = Nothing
        Try
            command = Access15Manager.Application.DoCmd
            command.OpenForm(formName, CType(view, Access.AcFormView), Type.Missing, Type.Missing, Access.AcFormOpenDataMode.acFormPropertySettings, Access.AcWindowMode.acWindowNormal)
            ' This runs only when a caption is given, and relies on the form being open under
            ' formName from the call above. Every control is scanned, and each NavigationButton
            ' whose Caption equals subFormName exactly (case-sensitive) gets focus. The loop does
            ' not stop at a match, so with duplicate captions the last button keeps focus. No
            ' match leaves focus unchanged.
            If Not String.IsNullOrEmpty(subFormName) Then
                For index As Integer = 0 To Access15Manager.Application.Forms(formName).Controls.Count - 1
                    If TypeOf (Access15Manager.Application.Forms(formName).Controls(index)) Is Access.NavigationButton Then
                        If subFormName.Equals((DirectCast(Access15Manager.Application.Forms(formName).Controls(index), Access.NavigationButton)).Caption) Then
                            DirectCast(Access15Manager.Application.Forms(formName).Controls(index), Access.NavigationButton).SetFocus()
                        End If
                    End If
                Next
            End If
        Finally
            Core.Access15Manager.ComObjectRelease(command)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same property-sheet sync as the other Design-view helpers.
    ''' </summary>
    Protected Sub OpenReportWithDesignView(reportName As String, Optional isShownPropertySheet As Boolean = False)
        OpenReport(reportName, Access.AcView.acViewDesign)
        Dim command As Microsoft.Office.Core.CommandBars = Nothing
        Try
            command = Access15Manager.Application.CommandBars
            Dim ret As Boolean = command.GetPressedMso("PropertySheet")
            If ret <> isShownPropertySheet Then
                command.ExecuteMso("PropertySheet")
            End If
        Finally
            Core.Access15Manager.ComObjectRelease(command)
        End Try
    End Sub


    Protected Sub OpenReportWithPrintView(reportName As String)
        OpenReport(reportName, Access.AcView.acViewPreview)
    End Sub

    Protected Sub OpenReportWithLayoutView(reportName As String, Optional selectionControlName As String = "")
        OpenReport(reportName, Access.AcView.acViewLayout, selectionControlName)
    End Sub

    ''' <summary>
    ''' Opens the report in a normal window. With the default empty selectionControlName, no control
    ''' is focused.
    ''' </summary>
    Private Sub OpenReport(reportName As String, view As Access.AcView, Optional selectionControlName As String = "")
        Dim command As Access.DoCmd = Nothing
        Try
            command = Access15Manager.Application.DoCmd
            command.OpenReport(reportName, view, Type.Missing, Type.Missing, Access.AcWindowMode.acWindowNormal)
            ' The named control is fetched from the open report and cast with DirectCast to
            ' TextBox. A name that is missing, or that belongs to another control type, throws
            ' before SetFocus.
            If Not String.IsNullOrEmpty(selectionControlName) Then
                DirectCast(Access15Manager.Application.Reports(reportName).Controls(selectionControlName), Access.TextBox).SetFocus()
            End If
        Finally
            Core.Access15Manager.ComObjectRelease(command)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the built-in Relationships command for the current database.
    ''' </summary>
    Protected Sub OpenRelationShip()
        Dim command As Access.DoCmd = Nothing
        Try
            command = Access15Manager.Application.DoCmd
            command.RunCommand(Access.AcCommand.acCmdRelationships)
        Finally
            Core.Access15Manager.ComObjectRelease(command)
        End Try
    End Sub
#End Region

#Region "ComObject Controlkit"
    ''' <summary>
    ''' Walks CurrentDb, TableDefs, the named TableDef and its Fields to delete fieldName. A missing
    ''' table or field makes the DAO indexer or Delete raise an error, and the Finally still runs.
    ''' </summary>
    Protected Sub DeleteColumn(tableName As String, fieldName As String)
        Dim app As Access.Application = Access15Manager.Application
        Dim db As DAO.Database = Nothing
        Dim tableDefs As DAO.TableDefs = Nothing
        Dim tableDef As DAO.TableDef = Nothing
        Dim fields As DAO.Fields = Nothing

        Try
            db = app.CurrentDb
            tableDefs = db.TableDefs
            tableDef = tableDefs(tableName)
            fields = tableDef.Fields

            ' カラムの削除
            fields.Delete(fieldName)
        Finally
            ' Releases in reverse order of acquisition, child collections before the database, and
            ' clears each variable after its release.
            Core.Access15Manager.ComObjectRelease(fields)
            fields = Nothing
            Core.Access15Manager.ComObjectRelease(tableDef)
            tableDef = Nothing
            Core.Access15Manager.ComObjectRelease(tableDefs)
            tableDefs = Nothing
            Core.Access15Manager.ComObjectRelease(db)
            db = Nothing
        End Try
    End Sub


#End Region

    ''' <summary>
    ''' Local mirror of the data-open modes for OpenTable. Its members take the implicit values
    ''' acAdd 0, acEdit 1 and acReadOnly 2, which is what the CType in OpenTable forwards.
    ''' </summary>
    Public Enum AcOpenDataMode

        acAdd
        acEdit
        acReadOnly

    End Enum

End Class
