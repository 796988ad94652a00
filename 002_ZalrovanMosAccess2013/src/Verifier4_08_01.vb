' Checks that the table named by TableName holds exactly MeanRecordCount rows, and that the field
' at zero-based position MeanFieldIndex, the second column, is neither Null nor empty in any row.
' The definition is read through DAO, and the rows are walked with a recordset opened from the
' TableDef. Nested Finally blocks release the recordset and then the definition objects.
Imports Microsoft.Office.Interop.Access
Imports Microsoft.Office.Interop.Access.Dao
Imports Zalrovan.Mos.Core

''' <summary>
''' 4-8-1 既存のテーブルにレコードを追加する
''' </summary>
Public Class Verifier4_08_01
    Inherits AbstractAccessVerifier

    Private Const TableName As String = "ツアー"

    ''' <summary>
    ''' データが含まれている件数
    ''' </summary>
    Private Const MeanRecordCount As Integer = 12

    ''' <summary>
    ''' 期待するフィールド位置
    ''' </summary>
    Private Const MeanFieldIndex As Integer = 1

    ''' <inheritdoc/>
    Protected Overrides Sub SaveInner()
        'do nothing
    End Sub

    ''' <inheritdoc/>
    Protected Overrides Function VerifyInner() As Boolean

        'アプリケーションを取得
        Dim objApp As Microsoft.Office.Interop.Access.Application = WorkOfficeManager.Application

        'オブジェクト定義
        Dim objDb As Microsoft.Office.Interop.Access.Dao.Database = Nothing
        Dim objTableDefs As Microsoft.Office.Interop.Access.Dao.TableDefs = Nothing
        Dim objTableDef As Microsoft.Office.Interop.Access.Dao.TableDef = Nothing
        Dim objRecordset As Microsoft.Office.Interop.Access.Dao.Recordset = Nothing

        Try

            objDb = objApp.CurrentDb()
            objTableDefs = objDb.TableDefs

            If WorkOfficeManager.IsExistsTable(TableName) = False Then
                Return False
            End If
            objTableDef = objTableDefs(TableName)

            'レコード件数の確認
            If objTableDef.RecordCount <> MeanRecordCount Then
                Return False
            End If

            'オブジェクト定義
            objRecordset = Nothing

            Try
                objRecordset = objTableDef.OpenRecordset()

                '対象フィールドがNULL、空白だった場合エラーとする
                Do Until objRecordset.EOF
                    ' DBNull is tested first because converting DBNull to String throws. OrElse
                    ' skips that conversion whenever the value is Null.
                    If Convert.IsDBNull(objRecordset.Fields(MeanFieldIndex).Value) OrElse String.IsNullOrEmpty(CType(objRecordset.Fields(MeanFieldIndex).Value, String)) Then
                        ' The recordset is closed before the early return, and the inner Finally
                        ' then releases it.
                        objRecordset.Close()
                        Return False
                    End If
                    objRecordset.MoveNext()
                Loop
                objRecordset.Close()
            Finally
                Access15Manager.ComObjectRelease(objRecordset)
                objRecordset = Nothing
            End Try

        Finally
            '解放処理
            Access15Manager.ComObjectRelease(objTableDef)
            objTableDef = Nothing

            Access15Manager.ComObjectRelease(objTableDefs)
            objTableDefs = Nothing

            Access15Manager.ComObjectRelease(objDb)
            objDb = Nothing
        End Try

        Return True

    End Function

End Class
