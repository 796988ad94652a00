' Checks the two date fields named in FieldNames, one after the other. VerifyInner requires the
' table to be closed and each field's Format to be exactly "Long Date". VerifyInnerMistake
' requires each field to have no input mask, caption, validation rule, validation text or default
' value. Both loop over the same list and return False on the first field that fails. SaveInner
' does nothing, so the stored design is read as it is.
Option Explicit On

Imports Zalrovan.Mos.Core

Public Class Verifier1_13_01 : Inherits AbstractAccessVerifier

    Private Const TableName As String = "会議室予約"
    Private Const MeanFormat As String = "Long Date"

    ''' <summary>
    ''' One shared read-only list for all instances; its order is the order in which fields are
    ''' checked.
    ''' </summary>
    Private Shared ReadOnly FieldNames As New List(Of String) From {"使用日", "予約日"}

    Protected Overrides ReadOnly Property IsNeedMistakeCheckAtReal() As Boolean
        Get
            Return True
        End Get
    End Property

    Protected Overrides Sub SaveInner()
        ' DO NOTHING
    End Sub

    Protected Overrides Function VerifyInnerMistake() As Boolean

        Dim application = WorkOfficeManager.Application
        Dim db As Microsoft.Office.Interop.Access.Dao.Database = Nothing
        Dim tableDefs As Microsoft.Office.Interop.Access.Dao.TableDefs = Nothing
        Dim tableDef As Microsoft.Office.Interop.Access.Dao.TableDef = Nothing
        Dim fields As Microsoft.Office.Interop.Access.Dao.Fields = Nothing
        Dim field As Microsoft.Office.Interop.Access.Dao.Field = Nothing

        Try
            db = application.CurrentDb
            tableDefs = db.TableDefs
            tableDef = tableDefs(TableName)
            fields = tableDef.Fields

            For Each targetFieldName As String In FieldNames
                ' field is reused across passes, so the previous field is released before the next
                ' lookup; the Finally below releases only the last one.
                Access15Manager.ComObjectRelease(field)
                ' Cleared before the lookup so that, if fields(targetFieldName) throws, the
                ' Finally does not release the already released previous field a second time.
                field = Nothing
                field = fields(targetFieldName)

                If String.IsNullOrEmpty(GetPropertyValue(field, "InputMask")) = False Then
                    Return False
                End If
                If String.IsNullOrEmpty(GetPropertyValue(field, "Caption")) = False Then
                    Return False
                End If
                If String.IsNullOrEmpty(field.ValidationRule) = False Then
                    Return False
                End If
                If String.IsNullOrEmpty(field.ValidationText) = False Then
                    Return False
                End If
                ' Any non-empty DefaultValue fails; Nothing and empty text both pass.
                If String.IsNullOrEmpty(field.DefaultValue) = False Then
                    Return False
                End If
            Next

        Catch ex As Exception
            ' Any error, from the table lookup to a single field, gives False instead of leaving
            ' the method.
            Return False
        Finally
            Access15Manager.ComObjectRelease(field)
            Access15Manager.ComObjectRelease(fields)
            Access15Manager.ComObjectRelease(tableDef)
            Access15Manager.ComObjectRelease(tableDefs)
            Access15Manager.ComObjectRelease(db)
        End Try

        Return True

    End Function

    Protected Overrides Function VerifyInner() As Boolean

        ' An open table fails before any DAO object is taken.
        If WorkOfficeManager.IsLoadedTable(TableName) Then
            Return False
        End If

        Dim application = WorkOfficeManager.Application
        Dim db As Microsoft.Office.Interop.Access.Dao.Database = Nothing
        Dim tableDefs As Microsoft.Office.Interop.Access.Dao.TableDefs = Nothing
        Dim tableDef As Microsoft.Office.Interop.Access.Dao.TableDef = Nothing
        Dim fields As Microsoft.Office.Interop.Access.Dao.Fields = Nothing
        Dim field As Microsoft.Office.Interop.Access.Dao.Field = Nothing
        Dim properties As Microsoft.Office.Interop.Access.Dao.Properties = Nothing
        Dim formatProperty As Microsoft.Office.Interop.Access.Dao.Property = Nothing

        Try
            db = application.CurrentDb
            tableDefs = db.TableDefs
            tableDef = tableDefs(TableName)
            fields = tableDef.Fields

            For Each targetFieldName As String In FieldNames

                ' Reset on each pass so that, if a lookup throws, the inner Finally does not
                ' release an object from the previous field that was already released there.
                field = Nothing
                properties = Nothing
                formatProperty = Nothing

                Try
                    field = fields(targetFieldName)
                    properties = field.Properties
                    formatProperty = properties("Format")

                    If MeanFormat.Equals(formatProperty.Value) = False Then
                        Return False
                    End If

                Catch ex As Exception
                    ' Errors for one field, such as a missing Format property, give False; errors
                    ' getting the database, table or Fields collection are not caught and reach
                    ' the caller after the outer Finally.
                    Return False
                Finally
                    Access15Manager.ComObjectRelease(formatProperty)
                    Access15Manager.ComObjectRelease(properties)
                    Access15Manager.ComObjectRelease(field)
                End Try

            Next

            ' Reached only when every field in FieldNames passed; the outer Finally still runs
            ' after this Return.
            Return True

        Finally
            Access15Manager.ComObjectRelease(fields)
            Access15Manager.ComObjectRelease(tableDef)
            Access15Manager.ComObjectRelease(tableDefs)
            Access15Manager.ComObjectRelease(db)
        End Try

    End Function

End Class
