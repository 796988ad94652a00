' Checks for a relationship from 社員 to 会議室予約 joined on 社員ID in both tables with Attributes exactly
' 0. It fails at once when the manager's IsLoadedRelationship returns True. Otherwise VerifyInner
' scans db.Relations and returns True at the first relation matching the table pair, the
' attributes and the single field pair, or False when none does. SaveInner is empty. DAO objects
' are released in nested Finally blocks, so Continue For and Exit For leave nothing held.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Access.Dao
Imports Zalrovan.Mos.Core

''' <summary>
''' Verifier1_04_01
''' </summary>
Public Class Verifier1_04_01
    Inherits AbstractAccessVerifier

    Private Const TableName As String = "社員"
    Private Const ForeignTableName As String = "会議室予約"

    ''' <summary>
    ''' 実データへの保存を行います.
    ''' </summary>
    Protected Overrides Sub SaveInner()

    End Sub

    ''' <summary>
    ''' データ構造の検証を行います.
    ''' </summary>
    ''' <returns>True:検証OK. False:検証NG.</returns>
    Protected Overrides Function VerifyInner() As Boolean
        ' This test comes before CurrentDb is called, so no DAO object is opened when it returns
        ' False.
        If Me.WorkOfficeManager.IsLoadedRelationship() = True Then
            Return False
        End If

        Dim app As Microsoft.Office.Interop.Access.Application = Me.WorkOfficeManager.Application

        Dim db As Database = Nothing
        Dim relations As Relations = Nothing
        Dim tableDefs As TableDefs = Nothing

        Try
            db = app.CurrentDb()
            relations = db.Relations

            ' Remains False if Relations is empty, since the loop body then never runs.
            Dim retFlg As Boolean = False
            For index As Integer = 0 To relations.Count - 1 Step 1
                Dim relation As Relation = Nothing

                Try
                    relation = relations.Item(index)
                    If Me.TableName.Equals(relation.Table) = False Then
                        Continue For
                    End If

                    If Me.ForeignTableName.Equals(relation.ForeignTable) = False Then
                        Continue For
                    End If

                    ' Any nonzero Attributes value causes the relation to be passed over rather
                    ' than failing the check on its own.
                    If relation.Attributes <> 0 Then
                        Continue For
                    End If

                    Dim fields As Fields = Nothing
                    Try
                        fields = relation.Fields

                        ' With exactly one field pair required, the inner loop runs once; a
                        ' two-field relation that includes 社員ID is skipped.
                        If fields.Count <> 1 Then
                            Continue For
                        End If

                        Dim ret As Boolean = True
                        For fieldIndex As Integer = 0 To fields.Count - 1 Step 1
                            Dim field As Field = Nothing
                            Try
                                field = fields.Item(fieldIndex)

                                ' 社員ID must be the field name on the 社員 side (Name) and on the
                                ' 会議室予約 side (ForeignName).
                                If "社員ID".Equals(field.Name) = False Then
                                    ret = False
                                    Exit For
                                End If

                                If "社員ID".Equals(field.ForeignName) = False Then
                                    ret = False
                                    Exit For
                                End If

                            Finally
                                Access15Manager.ComObjectRelease(field)
                                field = Nothing
                            End Try
                        Next fieldIndex

                        If ret = True Then
                            retFlg = True
                            ' Exits the relation loop after the first match; the two Finally
                            ' blocks still run before Return retFlg.
                            Exit For
                        End If

                    Finally
                        Access15Manager.ComObjectRelease(fields)
                        fields = Nothing
                    End Try
                Finally
                    Access15Manager.ComObjectRelease(relation)
                    relation = Nothing
                End Try
            Next index

            Return retFlg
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
