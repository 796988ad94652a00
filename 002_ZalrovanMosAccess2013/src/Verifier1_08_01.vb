' Checks one field of an Access table through DAO: VerifyInner requires the field's Format
' property to equal MeanFormat exactly, and VerifyInnerMistake requires the input mask, caption,
' validation rule and validation text to be empty and the default value to be the text "0".
' SaveInner saves the table through WorkOfficeManager.DoCmdSave. Both checks walk the same chain,
' CurrentDb to TableDefs to TableDef to Fields to Field. Each check releases every COM object it
' obtained in a Finally block, innermost first.
Option Explicit On

Imports Zalrovan.Mos.Core

Public Class Verifier1_08_01 : Inherits AbstractAccessVerifier

    Private Const TableName As String = "会議室"
    Private Const FieldName As String = "定員"
    ''' <summary>
    ''' An Access number format made of the digit placeholder 0 and a literal suffix in quotes; the
    ''' doubled quotes are VB escapes, so the stored text is 0"名".
    ''' </summary>
    Private Const MeanFormat As String = "0""名"""

    ''' <summary>
    ''' Always True here, and paired with the VerifyInnerMistake override below.
    ''' </summary>
    Protected Overrides ReadOnly Property IsNeedMistakeCheckAtReal() As Boolean
        Get
            Return True
        End Get
    End Property

    Protected Overrides Sub SaveInner()
        WorkOfficeManager.DoCmdSave(Microsoft.Office.Interop.Access.AcObjectType.acTable, TableName)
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
            field = fields(FieldName)

            ' InputMask and Caption are not typed members of a DAO Field, so they are read by name
            ' through GetPropertyValue; any non-empty value fails the check.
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
            ' DefaultValue must be present and its text exactly "0", so "=0" or " 0" also fails;
            ' Nothing is tested first so that ToString is never called on Nothing.
            If field.DefaultValue Is Nothing Then
                Return False
            End If
            If field.DefaultValue.ToString <> "0" Then
                Return False
            End If

        Catch ex As Exception
            ' Any COM error, such as a missing table or field, gives False instead of leaving the
            ' method.
            Return False
        Finally
            ' Released child first, then parent, so each object is freed before the collection it
            ' came from.
            Access15Manager.ComObjectRelease(field)
            Access15Manager.ComObjectRelease(fields)
            Access15Manager.ComObjectRelease(tableDef)
            Access15Manager.ComObjectRelease(tableDefs)
            Access15Manager.ComObjectRelease(db)
        End Try

        Return True

    End Function

    Protected Overrides Function VerifyInner() As Boolean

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
            field = fields(FieldName)

            properties = field.Properties
            formatProperty = properties("Format")

            ' Equals compares against Value as an Object, so it is True only when Value is a
            ' String with identical text; with no Catch here, a missing Format property raises an
            ' error that reaches the caller.
            If MeanFormat.Equals(formatProperty.Value) = False Then
                Return False
            End If

        Finally
            Access15Manager.ComObjectRelease(formatProperty)
            Access15Manager.ComObjectRelease(properties)
            Access15Manager.ComObjectRelease(field)
            Access15Manager.ComObjectRelease(fields)
            Access15Manager.ComObjectRelease(tableDef)
            Access15Manager.ComObjectRelease(tableDefs)
            Access15Manager.ComObjectRelease(db)
        End Try

        Return True

    End Function

End Class
