' Checks that the 予約 table's primary key is the single field 予約ID. SaveInner saves the table.
' VerifyInner then scans every DAO index of its definition for one that is both unique and primary
' and covers only that field. Each index and its field collection are released inside the loop,
' and the table objects are released in the outer Finally.
Imports Microsoft.Office.Interop
Imports Zalrovan.Mos.Core

Public Class Verifier4_12_01
    Inherits AbstractAccessVerifier

    Private Const TableName As String = "予約"
    Private Const FieldName As String = "予約ID"

    Protected Overrides Sub SaveInner()
        Me.WorkOfficeManager.DoCmdSave(Access.AcObjectType.acTable, Me.TableName)
    End Sub

    Protected Overrides Function VerifyInner() As Boolean

        Dim app As Access.Application = Me.WorkOfficeManager.Application

        Dim db As Access.Dao.Database = Nothing
        Dim tableDefs As Access.Dao.TableDefs = Nothing
        Dim table As Access.Dao.TableDef = Nothing

        Dim indexes As Access.Dao.Indexes = Nothing

        Dim ret As Boolean = False

        Try
            db = app.CurrentDb()
            tableDefs = db.TableDefs

            If Not Me.WorkOfficeManager.IsExistsTable(TableName) Then
                Return False
            End If

            table = tableDefs.Item(TableName)

            indexes = table.Indexes

            ' A match only sets ret, so scanning continues to the end; a table without indexes
            ' leaves ret False.
            For i As Integer = 0 To indexes.Count - 1

                Dim index As Access.Dao.Index = Nothing

                Try

                    index = indexes.Item(i)

                    If Not index.Unique Then
                        Continue For
                    End If

                    ' Being unique is not enough: a unique secondary index on 予約ID is skipped.
                    If Not index.Primary Then
                        Continue For
                    End If


                    ' Declared as Object, so Count and fields(0).Name bind late, at run time.
                    ' Continue For still runs both Finally blocks.
                    Dim fields As Object = Nothing

                    Try
                        fields = index.Fields
                        ' A composite primary key that includes 予約ID has more than one field and
                        ' does not count.
                        If Not fields.Count = 1 Then
                            Continue For
                        End If

                        If Not fields(0).Name = Me.FieldName Then
                            Continue For
                        End If

                        ret = True
                    Finally
                        Access15Manager.ComObjectRelease(fields)
                        fields = Nothing
                    End Try

                Finally
                    Access15Manager.ComObjectRelease(index)
                    index = Nothing
                End Try

            Next

        Finally

            Access15Manager.ComObjectRelease(indexes)
            indexes = Nothing

            Access15Manager.ComObjectRelease(table)
            table = Nothing

            Access15Manager.ComObjectRelease(tableDefs)
            tableDefs = Nothing

            Access15Manager.ComObjectRelease(db)
            db = Nothing
        End Try

        Return ret
    End Function
End Class
