' Checks that the named field of the category table has no default value. SaveInner saves the
' table through DoCmdSave before the check. VerifyInner walks database, table definitions, table
' and field, and returns whether DefaultValue is null or empty.
Imports Zalrovan.Mos.Core
Imports Microsoft.Office.Interop
#Region "問題2-8-1:フィールドの編集（規定値）"
Public Class Verifier2_08_01
    Inherits AbstractAccessVerifier

#Region "Property/Member"
    Private Const TableName As String = "講座区分"
    ''' <summary>
    ''' Used as the exact DAO field name, including the equals sign.
    ''' </summary>
    Private Const FieldName As String = "国内=海外"
#End Region

#Region "Save/Verify"

    Protected Overrides Sub SaveInner()
        'オブジェクトを保存する
        Me.WorkOfficeManager.DoCmdSave(Access.AcObjectType.acTable, Verifier2_08_01.TableName)
    End Sub

    Protected Overrides Function VerifyInner() As Boolean

        '-----テーブルがある
        If Not Me.WorkOfficeManager.IsExistsTable(Verifier2_08_01.TableName) Then Return False

        Dim app = Me.WorkOfficeManager.Application


        Dim db As Microsoft.Office.Interop.Access.Dao.Database = Nothing
        Dim tdfs As Microsoft.Office.Interop.Access.Dao.TableDefs = Nothing
        Dim tdf As Microsoft.Office.Interop.Access.Dao.TableDef = Nothing

        Dim flds As Microsoft.Office.Interop.Access.Dao.Fields = Nothing
        Dim fld As Microsoft.Office.Interop.Access.Dao.Field = Nothing

        Try
            db = app.CurrentDb
            tdfs = db.TableDefs
            tdf = tdfs(Verifier2_08_01.TableName)

            flds = tdf.Fields
            ' No Catch here: if the field is not found, Item throws and the exception leaves
            ' VerifyInner. The Finally block still releases the COM objects in reverse order.
            fld = flds.Item(Verifier2_08_01.FieldName)

            '-----既定値が未設定
            Return String.IsNullOrEmpty(fld.DefaultValue)

        Finally
            Access15Manager.ComObjectRelease(fld)
            fld = Nothing
            Access15Manager.ComObjectRelease(flds)
            flds = Nothing
            Access15Manager.ComObjectRelease(tdf)
            tdf = Nothing
            Access15Manager.ComObjectRelease(tdfs)
            tdfs = Nothing
            Access15Manager.ComObjectRelease(db)
            db = Nothing
        End Try


    End Function

#End Region
End Class
#End Region
