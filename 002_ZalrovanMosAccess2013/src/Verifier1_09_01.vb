' Passes only when the table named by TableName is not open and its definition has exactly three
' fields, none of them named FieldName. SaveInner does nothing, so the check reads the structure
' already stored in the current database.
Option Explicit On

Imports Zalrovan.Mos.Core

Public Class Verifier1_09_01 : Inherits AbstractAccessVerifier

    Private Const TableName As String = "会議室"
    Private Const FieldName As String = "備考"

    Protected Overrides Sub SaveInner()
        ' DO NOTHING
    End Sub

    Protected Overrides Function VerifyInner() As Boolean

        ' An open table fails at once, before any DAO object is taken, so nothing needs releasing
        ' on this path.
        If WorkOfficeManager.IsLoadedTable(TableName) Then
            Return False
        End If

        Dim application = WorkOfficeManager.Application
        Dim db As Microsoft.Office.Interop.Access.Dao.Database = Nothing
        Dim tableDefs As Microsoft.Office.Interop.Access.Dao.TableDefs = Nothing
        Dim tableDef As Microsoft.Office.Interop.Access.Dao.TableDef = Nothing
        Dim fields As Microsoft.Office.Interop.Access.Dao.Fields = Nothing

        Try
            db = application.CurrentDb
            tableDefs = db.TableDefs
            tableDef = tableDefs(TableName)
            fields = tableDef.Fields

            ' The count is tested first; with three fields, the loop then rejects the table if any
            ' one of them is named FieldName.
            If fields.Count <> 3 Then
                Return False
            End If

            For i = 0 To fields.Count - 1
                Dim field As Microsoft.Office.Interop.Access.Dao.Field = Nothing
                ' Each field is released in its own Finally, so an early Return inside the loop
                ' still frees it before the outer Finally runs.
                Try
                    field = fields(i)
                    If FieldName.Equals(field.Name) Then
                        Return False
                    End If
                Finally
                    Access15Manager.ComObjectRelease(field)
                End Try
            Next

        Finally
            Access15Manager.ComObjectRelease(fields)
            Access15Manager.ComObjectRelease(tableDef)
            Access15Manager.ComObjectRelease(tableDefs)
            Access15Manager.ComObjectRelease(db)
        End Try

        Return True

    End Function

End Class
