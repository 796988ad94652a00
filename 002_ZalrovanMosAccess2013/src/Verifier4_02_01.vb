' Checks the Flags column of the MSysNavPaneGroups system table. Among rows whose GroupCategoryId
' equals 2, IDs 7 and 8 must have Flags 1 and every other ID must have Flags 0. Rows in other
' categories are read but never judged. The table is opened read-only through DAO, and the COM
' references are released in Finally.
Imports Microsoft.Office.Interop.Access
Imports Microsoft.Office.Interop.Access.Dao
Imports Zalrovan.Mos.Core

''' <summary>
''' 4-2-1 あるテーブルに含まれるデータを更新する
''' </summary>
Public Class Verifier4_02_01
    Inherits AbstractAccessVerifier

    Private Const TableName As String = "MSysNavPaneGroups"

    ''' <summary>
    ''' 期待するFlag[1]
    ''' </summary>
    Private Const MeanFlags1 As Integer = 1

    ''' <summary>
    ''' 期待するFlag[0]
    ''' </summary>
    Private Const MeanFlags0 As Integer = 0

    ''' <summary>
    ''' GroupCategoryID[2]
    ''' </summary>
    Private Const MeanGroupCategoryID2 As Integer = 2

    ''' <summary>
    ''' IDが7
    ''' </summary>
    Private Const MeanID7 As Integer = 7

    ''' <summary>
    ''' IDが8
    ''' </summary>
    Private Const MeanID8 As Integer = 8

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
        Dim objFields As Microsoft.Office.Interop.Access.Dao.Fields = Nothing

        Try
            objDb = objApp.CurrentDb()
            ' This return is inside the Try, so the Finally still releases objDb.
            If WorkOfficeManager.IsExistsTable(TableName) = False Then
                Return False
            End If

            '対象テーブルを取得
            objTableDefs = objDb.TableDefs
            objTableDef = objTableDefs.Item(TableName)

            ' An empty table fails outright, instead of passing a loop that has no rows to reject.
            If objTableDef.RecordCount = 0 Then
                Return False
            End If

            '対象のフィールドを開く
            objRecordset = objDb.OpenRecordset(TableName, RecordsetTypeEnum.dbOpenDynaset, RecordsetOptionEnum.dbReadOnly)

            Do Until objRecordset.EOF

                ' Each value goes through CType to Integer, so a Null in any of these three fields
                ' throws. The Finally still runs before the exception leaves the method.
                Dim iGroupCategoryId As Integer = CType(objRecordset.Fields("GroupCategoryId").Value, Integer)
                Dim iFlags As Integer = CType(objRecordset.Fields("Flags").Value, Integer)
                Dim iID As Integer = CType(objRecordset.Fields("ID").Value, Integer)
                '商品番号が2のデータについてチェック(商品番号が7、8のデータは、Flags=1)
                If iGroupCategoryId = MeanGroupCategoryID2 Then
                    ' For example, a category-2 row with ID 7 and Flags 0 fails, and one with ID 3
                    ' and Flags 1 also fails. A row with ID 7 in another category is skipped.
                    Select Case iID
                        Case MeanID7, MeanID8
                            If Not (iFlags = MeanFlags1) Then
                                Return False
                            End If
                        Case Else
                            If Not (iFlags = MeanFlags0) Then
                                Return False
                            End If
                    End Select
                End If
                objRecordset.MoveNext()
            Loop
            'オープンしたレコードセットを閉じる
            objRecordset.Close()
            Return True

        Finally
            'オブジェクト解放
            Access15Manager.ComObjectRelease(objRecordset)
            objRecordset = Nothing

            Access15Manager.ComObjectRelease(objTableDef)
            objTableDef = Nothing

            Access15Manager.ComObjectRelease(objTableDefs)
            objTableDefs = Nothing

            Access15Manager.ComObjectRelease(objDb)
            objDb = Nothing
        End Try
    End Function

End Class
