' Checks that the table named by TableName carries a saved Filter property equal to
' MeanFilterFormat, with the table's own name substituted. The table must exist and must not be
' open. Any exception while reading the definition or the property turns into False, and the
' Finally releases each COM reference.
Imports Microsoft.Office.Interop.Access
Imports Microsoft.Office.Interop.Access.Dao
Imports Zalrovan.Mos.Core

''' <summary>
''' 4-7-1 テーブルにフィルタを適用する
''' </summary>
Public Class Verifier4_07_01
    Inherits AbstractAccessVerifier

    Private Const TableName As String = "顧客情報"
    Private Const FilterPropertyName As String = "Filter"
    Private Const MeanFilterFormat As String = "([{0}].[都道府県]=""東京都"")"

    ''' <inheritdoc/>
    Protected Overrides Sub SaveInner()
        'do nothing
    End Sub

    ''' <inheritdoc/>
    Protected Overrides Function VerifyInner() As Boolean

        '存在チェック
        If WorkOfficeManager.IsExistsTable(TableName) = False Then
            Return False
        End If

        '読込チェック
        Dim IsLoaded As Boolean = WorkOfficeManager.IsLoadedTable(TableName)
        ' An open table fails here, before any COM object is obtained.
        If IsLoaded = True Then
            Return False
        End If

        'アプリケーションを取得
        Dim objApp As Microsoft.Office.Interop.Access.Application = WorkOfficeManager.Application

        'オブジェクト定義
        Dim objDb As Microsoft.Office.Interop.Access.Dao.Database = Nothing
        Dim objTableDefs As Microsoft.Office.Interop.Access.Dao.TableDefs = Nothing
        Dim objTableDef As Microsoft.Office.Interop.Access.Dao.TableDef = Nothing
        Dim objProperties As Microsoft.Office.Interop.Access.Dao.Properties = Nothing
        Dim objProperty As Microsoft.Office.Interop.Access.Dao.Property = Nothing

        Try

            Try
                objDb = objApp.CurrentDb()
                objTableDefs = objDb.TableDefs
                objTableDef = objTableDefs(TableName)
                If objTableDef Is Nothing Then
                    Return False
                End If

                objProperties = objTableDef.Properties
                ' DAO raises an error when the named property is absent, so a table without a
                ' saved filter throws here and the Catch returns False.
                objProperty = objProperties.Item(FilterPropertyName)

                'フィルタの式が正しくない
                Dim strTargetFilter As String = CType(objProperty.Value, String)

                ' With TableName unchanged, the expected text is ([顧客情報].[都道府県]="東京都"). The
                ' comparison is ordinal, so any difference in spacing, brackets or quotes fails.
                Dim strFilter As String = String.Format(MeanFilterFormat, objTableDef.Name)
                If Not String.Equals(strTargetFilter, strFilter) Then
                    Return False
                End If
            Catch ex As Exception
                Return False
            End Try

        Finally
            '解放処理
            Access15Manager.ComObjectRelease(objProperty)
            objProperty = Nothing

            Access15Manager.ComObjectRelease(objProperties)
            objProperties = Nothing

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
