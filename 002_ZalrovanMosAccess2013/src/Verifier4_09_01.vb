' Checks that the 顧客情報 table's saved sort order is exactly the フリガナ column. SaveInner first saves
' the table through the work manager. VerifyInner then opens the current database, confirms the
' table exists, reads the table's DAO OrderBy property and compares it. Every COM object it took
' is released in reverse order of acquisition.
Imports Microsoft.Office.Interop
Imports Zalrovan.Mos.Core

Public Class Verifier4_09_01
    Inherits AbstractAccessVerifier

    Private Const TableName As String = "顧客情報"
    ''' <summary>
    ''' Compared with ordinal String.Equals, so the bracketed, table-qualified spelling must match
    ''' character for character; a bare フリガナ or an added DESC fails.
    ''' </summary>
    Private Const MeanOrderBy As String = "[顧客情報].[フリガナ]"

    Protected Overrides Sub SaveInner()

        Me.WorkOfficeManager.DoCmdSave(Access.AcObjectType.acTable, Me.TableName)

    End Sub

    Protected Overrides Function VerifyInner() As Boolean

        Dim app As Access.Application = Me.WorkOfficeManager.Application

        Dim db As Access.Dao.Database = Nothing
        Dim tableDefs As Access.Dao.TableDefs = Nothing
        Dim table As Access.Dao.TableDef = Nothing
        Dim tableProps As Access.Dao.Properties = Nothing
        Dim po As Access.Dao.Property = Nothing

        Try
            db = app.CurrentDb()
            tableDefs = db.TableDefs

            If Not Me.WorkOfficeManager.IsExistsTable(TableName) Then
                Return False
            End If

            table = tableDefs.Item(TableName)
            tableProps = table.Properties

            ' ソート順
            po = tableProps.Item("OrderBy")
            Dim orderby As String = po.Value
            If Not Me.MeanOrderBy.Equals(orderby) Then
                Return False
            End If

        Catch ex As Exception
            Return False

        Finally
            Access15Manager.ComObjectRelease(po)
            po = Nothing
            Access15Manager.ComObjectRelease(tableProps)
            tableProps = Nothing
            Access15Manager.ComObjectRelease(table)
            table = Nothing
            Access15Manager.ComObjectRelease(tableDefs)
            tableDefs = Nothing
            Access15Manager.ComObjectRelease(db)
            db = Nothing
        End Try

        Return True
    End Function
End Class
