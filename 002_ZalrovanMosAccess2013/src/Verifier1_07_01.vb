' Checks the 会議室NO field of the 会議室 table. Its Size must equal MeanSize (4). Its Format, InputMask
' and Caption properties, read through GetPropertyValue, and its ValidationRule and ValidationText
' must all be null or empty. VerifyInner returns False on the first setting that differs and True
' only when all of them pass. SaveInner saves the table through DoCmdSave.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Access.Dao
Imports Zalrovan.Mos.Core

''' <summary>
''' Verifier1_07_01
''' </summary>
Public Class Verifier1_07_01
    Inherits AbstractAccessVerifier

    Private Const TableName As String = "会議室"
    Private Const FieldName As String = "会議室NO"
    Private Const MeanSize As Integer = 4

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
            tableDef = tableDefs.Item(Me.TableName)
            fields = tableDef.Fields
            field = fields.Item(Me.FieldName)

            ' Size is compared exactly, so a field of size 2 or 8 fails just as any other value
            ' different from 4 does.
            If field.Size <> Me.MeanSize Then
                Return False
            End If

            ' A null or empty result passes; any text at all, for example a Format of "0000",
            ' makes the method return False.
            Dim str As String = Me.GetPropertyValue(field, "Format")
            If String.IsNullOrEmpty(str) = False Then
                Return False
            End If

            str = Me.GetPropertyValue(field, "InputMask")
            If String.IsNullOrEmpty(str) = False Then
                Return False
            End If

            str = Me.GetPropertyValue(field, "Caption")
            If String.IsNullOrEmpty(str) = False Then
                Return False
            End If

            str = field.ValidationRule
            If String.IsNullOrEmpty(str) = False Then
                Return False
            End If

            str = field.ValidationText
            If String.IsNullOrEmpty(str) = False Then
                Return False
            End If

            Return True
        Finally
            ' The Finally block releases the five DAO objects in reverse order of opening and runs
            ' on every return, including the early False ones.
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

    End Function
End Class
