' Checks that the 氏名 field of the 社員 table does not allow zero-length strings. SaveInner saves the
' 社員 table through the manager's DoCmdSave with acTable. VerifyInner opens Database, TableDefs,
' TableDef, Fields and Field in turn. The Finally block releases them in reverse order and also
' runs on the early False return.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Access.Dao
Imports Zalrovan.Mos.Core

''' <summary>
''' Verifier1_05_01
''' </summary>
Public Class Verifier1_05_01
    Inherits AbstractAccessVerifier

    Private Const TableName As String = "社員"
    Private Const FieldName As String = "氏名"

    ''' <summary>
    ''' 実データへの保存を行います.
    ''' </summary>
    Protected Overrides Sub SaveInner()
        Me.WorkOfficeManager.DoCmdSave(Access.AcObjectType.acTable, Me.TableName)
    End Sub

    ''' <summary>
    ''' データ構造の検証を行います.
    ''' </summary>
    ''' <returns>True:検証OK. False:検証NG.</returns>
    Protected Overrides Function VerifyInner() As Boolean
        Dim app As Microsoft.Office.Interop.Access.Application = Me.WorkOfficeManager.Application

        Dim db As Database = Nothing
        Dim tableDefs As TableDefs = Nothing
        Dim tableDef As TableDef = Nothing
        Dim fields As Fields = Nothing
        Dim field As Field = Nothing

        Try
            db = app.CurrentDb()
            tableDefs = db.TableDefs
            ' There is no Catch, so a missing table or field makes Item throw out of VerifyInner
            ' instead of returning False.
            tableDef = tableDefs.Item(Me.TableName)
            fields = tableDef.Fields
            field = fields.Item(Me.FieldName)

            If field.AllowZeroLength = True Then
                Return False
            End If

        Finally
            Access15Manager.ComObjectRelease(field)
            field = Nothing
            Access15Manager.ComObjectRelease(fields)
            fields = Nothing
            Access15Manager.ComObjectRelease(tableDef)
            tableDef = Nothing
            Access15Manager.ComObjectRelease(tableDefs)
            tableDefs = Nothing
            Access15Manager.ComObjectRelease(db)
            db = Nothing
        End Try

        Return True
    End Function
End Class
