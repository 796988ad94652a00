' Checks that the 予約 table has exactly four fields and that its first field is 予約ID, an AutoNumber
' long integer. SaveInner saves the table first. VerifyInner then reads the DAO field definition
' and releases the COM objects in reverse order. VerifyInner has no Catch, so DAO errors reach the
' caller instead of becoming False.
Imports Microsoft.Office.Interop
Imports Zalrovan.Mos.Core

Public Class Verifier4_11_01
    Inherits AbstractAccessVerifier

    Private Const TableName As String = "予約"
    Private Const FieldName As String = "予約ID"

    Protected Overrides Sub SaveInner()
        Me.WorkOfficeManager.DoCmdSave(Access.AcObjectType.acTable, Me.TableName)
    End Sub

    Protected Overrides Function VerifyInner() As Boolean

        Dim app As Access.Application = Me.WorkOfficeManager.Application

        Dim db As Access.Dao.Database = Nothing
        Dim tableDefs As Access.Dao.TableDefs = Nothing
        Dim table As Access.Dao.TableDef = Nothing
        Dim fields As Access.Dao.Fields = Nothing
        Dim field As Access.Dao.Field = Nothing

        Try
            db = app.CurrentDb()
            tableDefs = db.TableDefs

            If Not Me.WorkOfficeManager.IsExistsTable(TableName) Then
                Return False
            End If

            table = tableDefs.Item(TableName)
            fields = table.Fields

            ' Adding or deleting any field changes the count and fails, even if 予約ID itself is
            ' correct.
            If Not fields.Count = 4 Then
                Return False
            End If

            ' Position matters: 予約ID must be the field at index 0, not merely present somewhere in
            ' the table.
            field = fields.Item(0)

            If Not Me.FieldName.Equals(field.Name) Then
                Return False
            End If

            ' フィールドタイプが長整数型かチェック
            If Not field.Type = Access.Dao.DataTypeEnum.dbLong Then
                Return False
            End If

            ' フィールドがオートナンバー型かチェック
            If Not field.Attributes = (Access.Dao.FieldAttributeEnum.dbFixedField Or Access.Dao.FieldAttributeEnum.dbAutoIncrField) Then
                Return False
            End If

        Finally
            Access15Manager.ComObjectRelease(field)
            field = Nothing
            Access15Manager.ComObjectRelease(fields)
            fields = Nothing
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
