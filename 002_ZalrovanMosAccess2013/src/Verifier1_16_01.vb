' Checks the datasheet column visibility of the 社員 table. Each field is read through DAO, and its
' ColumnHidden property must be True for the フリガナ field and False for every other field. The check
' returns False while the table is reported loaded. Each COM object is released, innermost first,
' whatever the result.
Imports Microsoft.Office.Interop.Access
Imports Zalrovan.Mos.Core

Public Class Verifier1_16_01
    Inherits AbstractAccessVerifier

    Private Const TableName As String = "社員"
    Private Const FieldName As String = "フリガナ"

    ''' <summary>
    ''' There is no save step here. VerifyInner reads the table definition directly.
    ''' </summary>
    Protected Overrides Sub SaveInner()
    End Sub

    Protected Overrides Function VerifyInner() As Boolean
        If WorkOfficeManager.IsLoadedTable(TableName) Then
            Return False
        End If

        Dim app As Microsoft.Office.Interop.Access.Application = WorkOfficeManager.Application

        Dim db As Dao.Database = Nothing
        Dim tableDefs As Dao.TableDefs = Nothing
        Dim tableDef As Dao.TableDef = Nothing
        Dim fields As Dao.Fields = Nothing
        Dim field As Dao.Field = Nothing
        Dim properties As Dao.Properties = Nothing
        Dim pro As Dao.Property = Nothing
        Try
            db = app.CurrentDb
            tableDefs = db.TableDefs
            tableDef = tableDefs.Item(TableName)
            fields = tableDef.Fields

            For i As Integer = 0 To fields.Count - 1 Step 1
                Try
                    field = fields(i)
                    properties = field.Properties
                    ' DAO's Item raises an error if the field has no ColumnHidden property.
                    ' Nothing here catches it, so it leaves VerifyInner after the Finally blocks
                    ' run.
                    pro = properties.Item("ColumnHidden")
                    ' Xor is True only when the hidden flag and the name test disagree. For フリガナ
                    ' with ColumnHidden True, True Xor True = False, so the field passes. Any
                    ' other hidden field gives True Xor False = True and fails at once.
                    If (CType(pro.Value, Boolean) Xor FieldName.Equals(field.Name)) Then
                        Return False
                    End If
                Finally
                    ' Runs on every pass, including the early Return False, so only one field's
                    ' objects are held at a time.
                    Access15Manager.ComObjectRelease(pro)
                    pro = Nothing

                    Access15Manager.ComObjectRelease(properties)
                    properties = Nothing

                    Access15Manager.ComObjectRelease(field)
                    field = Nothing
                End Try
            Next

            Return True
        Finally
            Access15Manager.ComObjectRelease(fields)
            fields = Nothing
            Access15Manager.ComObjectRelease(tableDef)
            tableDef = Nothing
            Access15Manager.ComObjectRelease(tableDefs)
            tableDefs = Nothing
            Access15Manager.ComObjectRelease(db)
            db = Nothing
        End Try
    End Function

End Class
