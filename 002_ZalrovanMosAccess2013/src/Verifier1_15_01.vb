' Checks that the table holds exactly the five fields in FieldNames, in any order. It compares the
' field count, then requires every field name to appear in the list. SaveInner saves the table
' only while it is open and otherwise does nothing.
Option Explicit On

Imports Zalrovan.Mos.Core

Public Class Verifier1_15_01 : Inherits AbstractAccessVerifier

    Private Const TableName As String = "社員"
    Private Const AfterFieldName As String = "部署名"

    ''' <summary>
    ''' AfterFieldName is just one entry of this list; the check ignores field order, so its
    ''' position here is never tested.
    ''' </summary>
    Private Shared ReadOnly FieldNames As New List(Of String) From {"社員ID", "氏名", "フリガナ", AfterFieldName, "内線"}

    Protected Overrides Sub SaveInner()
        If WorkOfficeManager.IsLoadedTable(TableName) = False Then
            Return
        End If
        WorkOfficeManager.DoCmdSave(Microsoft.Office.Interop.Access.AcObjectType.acTable, TableName)
    End Sub

    Protected Overrides Function VerifyInner() As Boolean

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

            ' Field names in a table are unique, so equal counts plus the Contains test below mean
            ' exactly these names; e.g. four expected fields plus one extra gives Count 5 but
            ' fails on the extra name.
            If fields.Count <> FieldNames.Count Then
                Return False
            End If
            For i = 0 To fields.Count - 1
                Dim field As Microsoft.Office.Interop.Access.Dao.Field = Nothing
                Try
                    field = fields(i)
                    If FieldNames.Contains(field.Name) = False Then
                        Return False
                    End If
                Finally
                    Access15Manager.ComObjectRelease(field)
                End Try
            Next

            ' Returned inside Try, so the Finally still releases the DAO objects.
            Return True

        Finally
            Access15Manager.ComObjectRelease(fields)
            Access15Manager.ComObjectRelease(tableDef)
            Access15Manager.ComObjectRelease(tableDefs)
            Access15Manager.ComObjectRelease(db)
        End Try

    End Function

End Class
