' Checks that the 受注 table's 受注日 field in the open database has the Format property yyyy/mm/dd and
' no Caption value, and SaveInner saves that table through WorkOfficeManager. VerifyInner first
' asks WorkOfficeManager whether the table exists. It then walks the DAO chain CurrentDb,
' TableDefs, TableDef, Fields, Field and Properties, keeping each COM object in its own local so
' the Finally block can release every one.
Imports Microsoft.Office.Interop
Imports Zalrovan.Mos.Core

''' <summary>
''' プロパティシート値検証クラス（3_08_01）
''' </summary>
Public Class Verifier3_08_01
    Inherits AbstractAccessVerifier

    Private Const TableName As String = "受注"
    Private Const FieldName As String = "受注日"
    Private Const MeanFormat As String = "yyyy/mm/dd"

    ''' <summary>
    ''' データを保存します。
    ''' </summary>
    Protected Overrides Sub SaveInner()
        Me.WorkOfficeManager.DoCmdSave(Access.AcObjectType.acTable, Me.TableName)
    End Sub

    ''' <summary>
    ''' 内部検証ロジックを実装します。
    ''' </summary>
    ''' <returns>検証結果に成功した場合、true。それ以外の場合、false。</returns>
    Protected Overrides Function VerifyInner() As Boolean
        ' テーブルの存在チェック
        If Not Me.WorkOfficeManager.IsExistsTable(Me.TableName) Then
            ' Returning here, before the Try, means no DAO object has been fetched yet, so there
            ' is nothing to release.
            Return False
        End If

        ' フィールドのプロパティをチェック
        Dim app = Me.WorkOfficeManager.Application
        ' Each local starts as Nothing so that, if a lookup fails partway, the Finally only
        ' releases the objects already obtained.
        Dim database As Access.Dao.Database = Nothing
        Dim tableDefs As Access.Dao.TableDefs = Nothing
        Dim table As Access.Dao.TableDef = Nothing
        Dim fields As Access.Dao.Fields = Nothing
        Dim field As Access.Dao.Field = Nothing
        Dim properties As Access.Dao.Properties = Nothing
        Dim mergeForm As Access.Dao.Property = Nothing

        Try
            database = app.CurrentDb
            tableDefs = database.TableDefs
            table = tableDefs(Me.TableName)
            fields = table.Fields
            field = fields(Me.FieldName)
            properties = field.Properties
            mergeForm = properties("Format")

            ' Equals compares the string constant with the property's Value as an Object, so a
            ' Value that is not a String, or that differs in case or separators such as
            ' yyyy-mm-dd, fails the check.
            If Not Me.MeanFormat.Equals(mergeForm.Value) Then
                Return False
            End If

            ' The field must have no Caption value at all, or an empty one, for the check to pass.
            If Not String.IsNullOrEmpty(GetPropertyValue(field, "Caption")) Then
                Return False
            End If

            Return True
        Finally
            ' Objects are released in reverse order of acquisition, from the property up to the
            ' database, and each variable is cleared after its release.
            Access15Manager.ComObjectRelease(mergeForm)
            mergeForm = Nothing
            Access15Manager.ComObjectRelease(properties)
            properties = Nothing
            Access15Manager.ComObjectRelease(field)
            field = Nothing
            Access15Manager.ComObjectRelease(fields)
            fields = Nothing
            Access15Manager.ComObjectRelease(table)
            table = Nothing
            Access15Manager.ComObjectRelease(tableDefs)
            tableDefs = Nothing
            Access15Manager.ComObjectRelease(database)
            database = Nothing
        End Try
    End Function
End Class
