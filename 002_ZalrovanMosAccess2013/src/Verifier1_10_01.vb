' Checks that the table has exactly five fields and that its first field is FieldName, typed Long
' with the auto-increment attribute. VerifyInner tests the count, then examines the field at index
' 0 and sets found only when all three conditions hold. SaveInner saves the table through
' DoCmdSave.
Option Explicit On

Imports Zalrovan.Mos.Core

Public Class Verifier1_10_01 : Inherits AbstractAccessVerifier

    Private Const TableName As String = "会議室予約"
    Private Const FieldName As String = "予約NO"

    Protected Overrides Sub SaveInner()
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

            ' Any other field count fails before a single field is fetched.
            If fields.Count <> 5 Then
                Return False
            End If

            Dim found = False
            For i = 0 To fields.Count - 1
                Dim field As Microsoft.Office.Interop.Access.Dao.Field = Nothing
                Try
                    field = fields(i)
                    ' Only index 0 can pass: a matching first field leaves the loop through Exit
                    ' For; otherwise the next pass has i = 1 and returns False.
                    If i <> 0 Then
                        Return False
                    End If
                    If FieldName.Equals(field.Name) Then
                        If field.Type = Microsoft.Office.Interop.Access.Dao.DataTypeEnum.dbLong Then
                            ' Attributes is a bit mask; And with dbAutoIncrField is non-zero, and
                            ' so True, only when that bit is set, e.g. a field with other bits but
                            ' not this one gives 0 and is rejected.
                            If field.Attributes And Microsoft.Office.Interop.Access.Dao.FieldAttributeEnum.dbAutoIncrField Then
                                found = True
                                Exit For
                            End If
                        End If
                    End If
                Finally
                    ' This Finally also runs on Exit For and on Return, so the field is released
                    ' on every path out of the loop body.
                    Access15Manager.ComObjectRelease(field)
                End Try
            Next
            If found = False Then
                Return False
            End If

        Finally
            Access15Manager.ComObjectRelease(fields)
            Access15Manager.ComObjectRelease(tableDef)
            Access15Manager.ComObjectRelease(tableDefs)
            Access15Manager.ComObjectRelease(db)
        End Try

        Return True

    End Function

End Class
