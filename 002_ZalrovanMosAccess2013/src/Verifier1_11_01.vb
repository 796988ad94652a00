' Checks that the table has a primary key index made of exactly one field, FieldName. VerifyInner
' scans every index in tableDef.Indexes and sets result when an index is unique, primary and
' covers only that field. Other indexes are skipped, so extra indexes do not cause failure.
' SaveInner saves the table through DoCmdSave.
Option Explicit On

Imports Zalrovan.Mos.Core

Public Class Verifier1_11_01 : Inherits AbstractAccessVerifier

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
        Dim indexes As Microsoft.Office.Interop.Access.Dao.Indexes = Nothing

        ' Starts False, so a table with no indexes, or none that qualifies, yields False.
        Dim result = False

        Try
            db = application.CurrentDb
            tableDefs = db.TableDefs
            tableDef = tableDefs(TableName)
            indexes = tableDef.Indexes

            For i = 0 To indexes.Count - 1
                Dim index As Microsoft.Office.Interop.Access.Dao.Index = Nothing
                Try
                    index = indexes(i)
                    If index.Unique = False Then
                        Continue For
                    End If
                    If index.Primary = False Then
                        Continue For
                    End If
                    ' Inferred as Object, so Count, the default indexer and Name on it are
                    ' late-bound calls.
                    Dim fieldsObject = Nothing
                    Try
                        fieldsObject = index.Fields
                        ' A composite key, e.g. one of two fields, has Count 2 and is skipped even
                        ' if FieldName is one of its fields; Continue For still runs both Finally
                        ' blocks.
                        If fieldsObject.Count <> 1 Then
                            Continue For
                        End If
                        ' fieldsObject(0) is never held in a variable, so only the collection
                        ' itself is passed to ComObjectRelease.
                        If fieldsObject(0).Name <> FieldName Then
                            Continue For
                        End If

                        result = True

                    Finally
                        Access15Manager.ComObjectRelease(fieldsObject)
                    End Try
                Finally
                    Access15Manager.ComObjectRelease(index)
                End Try
            Next

        Finally
            Access15Manager.ComObjectRelease(indexes)
            Access15Manager.ComObjectRelease(tableDef)
            Access15Manager.ComObjectRelease(tableDefs)
            Access15Manager.ComObjectRelease(db)
        End Try

        Return result

    End Function

End Class
