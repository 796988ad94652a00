' Checks the table's data rather than its design. The table must hold exactly 49 records. The
' first record with 会議室NO 'A-1F' and 社員ID '0010' must carry the expected 使用日 and 予約日 values. The
' rows are read through a read-only dynaset recordset, which is closed and then released with the
' other DAO objects in the Finally block. SaveInner saves the table through DoCmdSave.
Option Explicit On

Imports Zalrovan.Mos.Core

Public Class Verifier1_12_01 : Inherits AbstractAccessVerifier

    Private Const TableName As String = "会議室予約"

    Protected Overrides Sub SaveInner()
        WorkOfficeManager.DoCmdSave(Microsoft.Office.Interop.Access.AcObjectType.acTable, TableName)
    End Sub

    Protected Overrides Function VerifyInner() As Boolean

        Dim application = WorkOfficeManager.Application
        Dim db As Microsoft.Office.Interop.Access.Dao.Database = Nothing
        Dim tableDefs As Microsoft.Office.Interop.Access.Dao.TableDefs = Nothing
        Dim tableDef As Microsoft.Office.Interop.Access.Dao.TableDef = Nothing
        Dim rs As Microsoft.Office.Interop.Access.Dao.Recordset = Nothing
        Dim fields As Microsoft.Office.Interop.Access.Dao.Fields = Nothing

        Try
            db = application.CurrentDb
            tableDefs = db.TableDefs
            tableDef = tableDefs(TableName)

            ' TableDef.RecordCount is read before any recordset is opened, so a wrong count fails
            ' without opening one.
            Dim recordCount = tableDef.RecordCount
            If recordCount <> 49 Then
                Return False
            End If

            ' FindFirst works on dynaset and snapshot recordsets but not on table-type ones, hence
            ' dbOpenDynaset; dbReadOnly keeps the check from editing data.
            rs = db.OpenRecordset(TableName, _
                                  Microsoft.Office.Interop.Access.Dao.RecordsetTypeEnum.dbOpenDynaset, _
                                  Microsoft.Office.Interop.Access.Dao.RecordsetOptionEnum.dbReadOnly)

            ' FindFirst stops at the first matching record, so if several rows match, only that
            ' first one is checked.
            rs.FindFirst("会議室NO = 'A-1F' AND 社員ID = '0010'")
            If rs.NoMatch Then
                Return False
            End If

            fields = rs.Fields

            If "会議室NO".Equals(fields("会議室NO").Name) = False Then
                Return False
            End If

            If "社員ID".Equals(fields("社員ID").Name) = False Then
                Return False
            End If

            ' Equals on the String literal is True only when Value is a String with that text, so
            ' a Null or numeric value fails.
            If "A-1F".Equals(fields("会議室NO").Value) = False Then
                Return False
            End If

            If "0010".Equals(fields("社員ID").Value) = False Then
                Return False
            End If

            ' Date.Equals compares full ticks, so a stored time of day other than midnight fails;
            ' a Null value makes CDate throw, and with no Catch the error leaves the method.
            If New Date(2014, 10, 29).Equals(CDate(fields("使用日").Value)) = False Then
                Return False
            End If


            If New Date(2014, 10, 15).Equals(CDate(fields("予約日").Value)) = False Then
                Return False
            End If

        Finally
            Access15Manager.ComObjectRelease(fields)
            ' rs is still Nothing if a failure happens before OpenRecordset, so Close is guarded;
            ' the recordset is closed before its reference is released.
            If rs IsNot Nothing Then
                rs.Close()
            End If
            Access15Manager.ComObjectRelease(rs)
            Access15Manager.ComObjectRelease(tableDef)
            Access15Manager.ComObjectRelease(tableDefs)
            Access15Manager.ComObjectRelease(db)
        End Try

        Return True

    End Function

End Class
