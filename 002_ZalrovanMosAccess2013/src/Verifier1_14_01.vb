' Checks that the table's saved sort order, the OrderBy entry in its DAO property collection, is
' exactly MeanOrderBy. SaveInner saves the table through DoCmdSave.
Option Explicit On

Imports Zalrovan.Mos.Core

Public Class Verifier1_14_01 : Inherits AbstractAccessVerifier

    Private Const TableName As String = "社員"
    ''' <summary>
    ''' Compared as exact text, so the bracketed, table-qualified form is required; e.g. "[フリガナ]"
    ''' alone, or a trailing " DESC", fails.
    ''' </summary>
    Private Const MeanOrderBy As String = "[社員].[フリガナ]"

    Protected Overrides Sub SaveInner()
        WorkOfficeManager.DoCmdSave(Microsoft.Office.Interop.Access.AcObjectType.acTable, TableName)
    End Sub

    Protected Overrides Function VerifyInner() As Boolean

        Dim application = WorkOfficeManager.Application
        Dim db As Microsoft.Office.Interop.Access.Dao.Database = Nothing
        Dim tableDefs As Microsoft.Office.Interop.Access.Dao.TableDefs = Nothing
        Dim tableDef As Microsoft.Office.Interop.Access.Dao.TableDef = Nothing
        Dim properties As Microsoft.Office.Interop.Access.Dao.Properties = Nothing
        Dim filterProperty As Microsoft.Office.Interop.Access.Dao.Property = Nothing

        Try
            db = application.CurrentDb
            tableDefs = db.TableDefs
            tableDef = tableDefs(TableName)
            properties = tableDef.Properties
            ' If the table has no OrderBy property, the lookup raises an error that, with no
            ' Catch, reaches the caller.
            filterProperty = properties("OrderBy")

            Dim filterValue As String = filterProperty.Value
            If MeanOrderBy.Equals(filterValue) = False Then
                Return False
            End If

        Finally
            Access15Manager.ComObjectRelease(filterProperty)
            Access15Manager.ComObjectRelease(properties)
            Access15Manager.ComObjectRelease(tableDef)
            Access15Manager.ComObjectRelease(tableDefs)
            Access15Manager.ComObjectRelease(db)
        End Try

        Return True

    End Function

End Class
