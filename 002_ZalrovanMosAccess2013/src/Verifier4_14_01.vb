' Checks that a relationship exists from ツアー to 予約 on コースID, with attribute value 0. VerifyInner
' walks every DAO Relation of the current database, skips those with other tables, attributes or
' field counts, and stops at the first match. Per-relation objects are released in the inner
' Finally on every path, including Continue For and Exit For.
Imports Microsoft.Office.Interop
Imports Zalrovan.Mos.Core

Public Class Verifier4_14_01
    Inherits AbstractAccessVerifier

    Private Const TableName As String = "ツアー"
    Private Const ForeignTableName As String = "予約"

    Protected Overrides Sub SaveInner()

    End Sub

    Protected Overrides Function VerifyInner() As Boolean

        Dim app As Access.Application = Me.WorkOfficeManager.Application

        Dim db As Access.Dao.Database = Nothing
        Dim relations As Access.Dao.Relations = Nothing
        Dim tableDefs As Access.Dao.TableDefs = Nothing

        Try
            db = app.CurrentDb()
            relations = db.Relations

            Dim ret As Boolean = False

            For i As Integer = 0 To relations.Count - 1

                Dim relation As Access.Dao.Relation = Nothing
                Dim fields As Access.Dao.Fields = Nothing
                Dim field As Access.Dao.Field = Nothing

                Try
                    relation = relations.Item(i)

                    ' Table is the primary side and ForeignTable the referencing side, so a
                    ' relationship drawn the other way round does not match.
                    If Not Me.TableName.Equals(relation.Table) Then
                        Continue For
                    End If

                    If Not Me.ForeignTableName.Equals(relation.ForeignTable) Then
                        Continue For
                    End If

                    ' Attributes must be exactly 0, meaning integrity is enforced with no
                    ' cascading update or delete. A flag such as dbRelationDontEnforce (2) or
                    ' dbRelationUpdateCascade (256) makes the value nonzero, and the relation is
                    ' skipped.
                    If relation.Attributes <> 0 Then
                        Continue For
                    End If

                    fields = relation.Fields
                    If fields.Count <> 1 Then
                        Continue For
                    End If

                    ' Item throws when the relation's single field has another name. The Catch
                    ' then ends the whole method with False instead of checking the remaining
                    ' relations.
                    field = fields.Item("コースID")

                    ' Both sides must use the same column name: コースID in ツアー and コースID in 予約.
                    If "コースID".Equals(field.Name) _
                        AndAlso "コースID".Equals(field.ForeignName) Then
                        ret = True
                        Exit For
                    End If

                Catch ex As Exception
                    Return False

                Finally
                    Access15Manager.ComObjectRelease(field)
                    field = Nothing
                    Access15Manager.ComObjectRelease(fields)
                    fields = Nothing
                    Access15Manager.ComObjectRelease(relation)
                    relation = Nothing
                End Try
            Next
            ' False when no relation matched, including when the database has no relations at all.
            Return ret

        Finally
            Access15Manager.ComObjectRelease(tableDefs)
            tableDefs = Nothing
            Access15Manager.ComObjectRelease(relations)
            relations = Nothing
            Access15Manager.ComObjectRelease(db)
            db = Nothing
        End Try

    End Function
End Class
