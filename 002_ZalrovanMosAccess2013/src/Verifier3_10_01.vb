' Searches the open database's relationships for one from 顧客 to 受注, joined on the single field
' 顧客ID with an Attributes value of zero, and returns true when one is found; SaveInner does
' nothing. Relations are read by index. The Relation, its Fields and the Field each sit in nested
' Try/Finally blocks, so every Continue For or Exit For still releases them before the next pass.
Imports Microsoft.Office.Interop
Imports Zalrovan.Mos.Core

''' <summary>
''' リレーションシップ検証クラス（3_10_01）
''' </summary>
Public Class Verifier3_10_01
    Inherits AbstractAccessVerifier

    Private Const TableName As String = "顧客"
    Private Const ForeignTableName As String = "受注"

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
        Dim app = Me.WorkOfficeManager.Application
        Dim database As Access.Dao.Database = Nothing
        Dim relations As Access.Dao.Relations = Nothing
        Dim tableDefs As Access.Dao.TableDefs = Nothing
        ' Declared as "= Nothing", a Boolean starts as False; result is also set to False
        ' explicitly before the loop.
        Dim result As Boolean = Nothing
        Dim count As Integer = Nothing
        Dim i As Integer = Nothing
        Dim relation As Access.Dao.Relation = Nothing
        Dim fields As Access.Dao.Fields = Nothing
        Dim field As Access.Dao.Field = Nothing

        Try
            database = app.CurrentDb
            relations = database.Relations

            result = False
            ' Count minus one gives the last index; with no relationships, count is -1, the loop
            ' body never runs, and the result stays False.
            count = relations.Count - 1
            For i = 0 To count
                ' Cleared first so that the Finally below only ever releases the relation fetched
                ' in this pass.
                relation = Nothing
                Try
                    relation = relations(i)

                    ' Table is the primary side and ForeignTable the related side, so a
                    ' relationship drawn the other way round is skipped.
                    If Not Me.TableName.Equals(relation.Table) Then
                        Continue For
                    End If
                    If Not Me.ForeignTableName.Equals(relation.ForeignTable) Then
                        Continue For
                    End If
                    ' Zero means no attribute flags are set; in DAO, flags such as not enforcing
                    ' integrity or cascading updates or deletes make the value nonzero, so such
                    ' relationships do not match.
                    If Not relation.Attributes = 0 Then
                        Continue For
                    End If

                    fields = Nothing
                    Try
                        fields = relation.Fields

                        ' A relationship joined on two or more fields is skipped even if one of
                        ' them is 顧客ID.
                        If Not fields.Count = 1 Then
                            Continue For
                        End If

                        field = Nothing
                        Try
                            field = fields(0)
                            ' Both the primary-side Name and the ForeignName must be exactly 顧客ID.
                            If Not "顧客ID".Equals(field.Name) Then
                                Continue For
                            End If

                            If Not "顧客ID".Equals(field.ForeignName) Then
                                Continue For
                            End If

                            result = True
                            ' Exit For runs all three Finally blocks, releasing field, fields and
                            ' relation, before leaving the loop.
                            Exit For
                        Finally
                            Access15Manager.ComObjectRelease(field)
                            field = Nothing
                        End Try
                    Finally
                        Access15Manager.ComObjectRelease(fields)
                        fields = Nothing
                    End Try

                Finally
                    Access15Manager.ComObjectRelease(relation)
                    relation = Nothing
                End Try
            Next

            Return result
        Finally
            Access15Manager.ComObjectRelease(tableDefs)
            tableDefs = Nothing
            Access15Manager.ComObjectRelease(relations)
            relations = Nothing
            Access15Manager.ComObjectRelease(database)
            database = Nothing
        End Try
    End Function

End Class
