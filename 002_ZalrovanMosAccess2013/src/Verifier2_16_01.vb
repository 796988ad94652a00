' Grades whether the current database has a relationship from table 講座 to foreign table 会員申込. The
' relationship must join on exactly one field pair, 講座コード on both sides, and its Attributes value
' must be one the current mode allows. VerifyInner scans db.Relations by index, skips each
' relation that fails any test, and stops at the first full match. Each Relation, its Fields
' collection and its single Field are released in nested Finally blocks, so Continue For and Exit
' For still free them before moving on.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Access
Imports Microsoft.Office.Interop.Access.Dao
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Interop.Word
Imports Zalrovan.Mos.Core

Public Class Verifier2_16_01
    Inherits AbstractAccessVerifier

    Private Const TABLE_NAME As String = "講座"
    Private Const FOREIGN_TABLE_NAME As String = "会員申込"

#Region "採点"
    Protected Overrides Sub SaveInner()
    End Sub

    Protected Overrides Function VerifyInner() As Boolean
        ' Access操作対象インスタンス取得
        Dim app As Microsoft.Office.Interop.Access.Application = Me.WorkOfficeManager.Application

        Dim db As DAO.Database = Nothing
        Dim relations As DAO.Relations = Nothing
        Dim tdefs As DAO.TableDefs = Nothing

        Try
            ' カレントデータベース取得
            db = app.CurrentDb()

            ' テーブル一覧を取得
            relations = db.Relations
            ' Stays False unless one relation passes every test; an empty Relations collection
            ' gives False.
            Dim existtable_flag As Boolean = False
            ' テーブル取得
            For i As Integer = 0 To relations.Count - 1

                Dim relation As Dao.Relation = Nothing

                Try
                    relation = relations.Item(i)

                    ' String.Equals compares ordinally and case-sensitively with the relation's
                    ' primary table name.
                    If (Not TABLE_NAME.Equals(relation.Table)) Then
                        Continue For
                    End If
                    If (Not FOREIGN_TABLE_NAME.Equals(relation.ForeignTable)) Then
                        Continue For
                    End If
                    ' In Mistake mode only an Attributes value of exactly 2 is accepted; in other
                    ' modes 2 or 6 are accepted. The whole value is compared, so any extra flag
                    ' bit makes the relation fail.
                    If (MyBase.Mode = TestMode.Mistake) Then
                        If (relation.Attributes <> 2) Then
                            Continue For
                        End If
                    Else
                        If (relation.Attributes <> 2 AndAlso relation.Attributes <> 6) Then
                            Continue For
                        End If
                    End If

                    Dim flds As DAO.Fields = Nothing

                    Try
                        flds = relation.Fields

                        ' A composite relationship with two or more field pairs is rejected even
                        ' when one of its pairs is 講座コード.
                        If (flds.Count <> 1) Then
                            Continue For
                        End If

                        Dim fld As Dao.Field = Nothing

                        Try
                            fld = flds.Item(0)
                            ' The primary-side Name and the ForeignName must both be 講座コード.
                            If ("講座コード" <> fld.Name) Then
                                Continue For
                            End If
                            If ("講座コード" <> fld.ForeignName) Then
                                Continue For
                            End If
                            existtable_flag = True
                            ' Exit For still runs the three enclosing Finally blocks before the
                            ' loop ends.
                            Exit For
                        Finally
                            Access15Manager.ComObjectRelease(fld)
                        End Try

                    Finally
                        Access15Manager.ComObjectRelease(flds)
                    End Try

                Finally
                    Access15Manager.ComObjectRelease(relation)
                End Try
            Next
            ' The nested Finally blocks have already freed the per-relation objects; the outer
            ' Finally below frees the collection and database.
            Return existtable_flag
        Finally
            Access15Manager.ComObjectRelease(tdefs)
            Access15Manager.ComObjectRelease(relations)
            Access15Manager.ComObjectRelease(db)
        End Try

    End Function
#End Region

End Class
