' Checks that the 受注 table exists, is not open, shows a totals row, and that its fields' aggregate
' settings follow a fixed pattern; SaveInner does nothing. VerifyInner goes from CurrentDb to the
' table's Properties to read TotalsRow, then visits each field and reads its AggregateType
' property. Objects fetched for each field are released at the end of each pass. The Finally block
' releases them again, which covers an early return from inside the loop.
Imports Microsoft.Office.Interop
Imports Zalrovan.Mos.Core

''' <summary>
''' 集計指定検証クラス（3_09_01）
''' </summary>
Public Class Verifier3_09_01
    Inherits AbstractAccessVerifier

    Private Const TableName As String = "受注"
    Private Const FieldName As String = "数量"

    ''' <summary>
    ''' データを保存します。
    ''' </summary>
    Protected Overrides Sub SaveInner()
        ' Do nothing.
    End Sub

    ''' <summary>
    ''' 内部検証ロジックを実装します。
    ''' </summary>
    ''' <returns>検証結果に成功した場合、true。それ以外の場合、false。</returns>
    Protected Overrides Function VerifyInner() As Boolean
        ' テーブルの存在チェック
        If Not Me.WorkOfficeManager.IsExistsTable(Me.TableName) Then
            Return False
        End If

        ' 対象のテーブルが開いていないことをチェック
        If Me.WorkOfficeManager.IsLoadedTable(Me.TableName) Then
            ' The verification fails while the table is loaded, so the table must be closed before
            ' the check can pass.
            Return False
        End If

        ' 集計行の設定をチェック
        Dim app = Me.WorkOfficeManager.Application
        Dim database As Access.Dao.Database = Nothing
        Dim tableDefs As Access.Dao.TableDefs = Nothing
        Dim tableDef As Access.Dao.TableDef = Nothing
        Dim tableDefProperties As Access.Dao.Properties = Nothing
        Dim fields As Access.Dao.Fields = Nothing
        Dim field As Access.Dao.Field = Nothing
        Dim fieldProperties As Access.Dao.Properties = Nothing
        Dim fieldProperty As Access.Dao.Property = Nothing

        Try
            database = app.CurrentDb
            tableDefs = database.TableDefs
            tableDef = tableDefs(Me.TableName)
            tableDefProperties = tableDef.Properties

            ' TotalsRow is converted to Boolean; False means no totals row is shown, and the check
            ' fails without looking at any field.
            If CType(tableDefProperties("TotalsRow").Value, Boolean) = False Then
                Return False
            End If

            fields = tableDef.Fields
            ' AggregateType 0 is treated as "no aggregate"; any other value counts as an aggregate
            ' being set.
            Const FPROP_AGGREGATE_TYPE_NONE As Integer = 0

            For Each field In fields
                fieldProperties = field.Properties
                fieldProperty = fieldProperties("AggregateType")

                ' The rule differs by field: 数量 must have AggregateType 0, and every other field
                ' must have a nonzero AggregateType. For example, a table whose second field has 0
                ' fails as soon as the loop reaches that field.
                If field.Name.Equals(Me.FieldName) Then
                    If Not fieldProperty.Value = FPROP_AGGREGATE_TYPE_NONE Then
                        Return False
                    End If
                ElseIf fieldProperty.Value = FPROP_AGGREGATE_TYPE_NONE Then
                    Return False
                End If

                ' Releasing and clearing at the end of each pass keeps only the current field's
                ' objects live, so the Finally never releases an object a second time.
                Access15Manager.ComObjectRelease(fieldProperty)
                fieldProperty = Nothing
                Access15Manager.ComObjectRelease(fieldProperties)
                fieldProperties = Nothing
                Access15Manager.ComObjectRelease(field)
                field = Nothing
            Next

            ' Reached only after every field has passed its rule.
            Return True
        Finally
            Access15Manager.ComObjectRelease(fieldProperty)
            fieldProperty = Nothing
            Access15Manager.ComObjectRelease(fieldProperties)
            fieldProperties = Nothing
            Access15Manager.ComObjectRelease(field)
            field = Nothing
            Access15Manager.ComObjectRelease(fields)
            fields = Nothing
            Access15Manager.ComObjectRelease(tableDefProperties)
            tableDefProperties = Nothing
            Access15Manager.ComObjectRelease(tableDef)
            tableDef = Nothing
            Access15Manager.ComObjectRelease(tableDefs)
            tableDefs = Nothing
            Access15Manager.ComObjectRelease(database)
            database = Nothing
        End Try
    End Function
End Class
