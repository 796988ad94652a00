' Checks that the ツアー table has a unique index over the single field コース名, and through
' VerifyInnerMistake that the field's other settings are as expected. VerifyInner fails while the
' table is open, then walks every index of the table's DAO definition. The mistake check reads the
' field's Required, AllowZeroLength and extended properties. Both methods release each COM object
' in a Finally block, and per-index objects are released inside the loop so none outlive their
' iteration.
Imports Microsoft.Office.Interop
Imports Zalrovan.Mos.Core

Public Class Verifier4_10_01
    Inherits AbstractAccessVerifier

    Private Const TableName As String = "ツアー"
    Private Const FieldName As String = "コース名"

    ''' <summary>
    ''' Returns True, pairing with the VerifyInnerMistake override below.
    ''' </summary>
    Protected Overrides ReadOnly Property IsNeedMistakeCheckAtReal As Boolean
        Get
            Return True
        End Get
    End Property
    ''' <summary>
    ''' Left empty, so no save is issued for this check.
    ''' </summary>
    Protected Overrides Sub SaveInner()

    End Sub

    Protected Overrides Function VerifyInner() As Boolean
        ' 開かれている場合は進めない
        If Me.WorkOfficeManager.IsLoadedTable(TableName) Then
            Return False
        End If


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

            ' A match only sets ret, so the loop keeps running over every index. Several matching
            ' indexes still give True, none gives False, and an empty Indexes collection skips the
            ' loop entirely.
            For i As Integer = 0 To indexes.Count - 1

                Dim index As Access.Dao.Index = Nothing

                Try

                    index = indexes.Item(i)

                    If Not index.Unique Then
                        ' Continue For leaves through the enclosing Finally blocks, so the index
                        ' is still released on skipped iterations.
                        Continue For
                    End If


                    ' Declared as Object, so Count and fields(0).Name are resolved late, at run
                    ' time.
                    Dim fields As Object = Nothing

                    Try
                        fields = index.Fields
                        ' A composite unique index that includes コース名 alongside other fields is
                        ' rejected; only a one-field index counts.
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

    ''' <summary>
    ''' Expects the field to be not required, to allow zero-length strings, to have Unicode
    ''' compression on, IMEMode "1" and IMESentenceMode "0". Any difference returns False, as does
    ''' any exception, such as a missing table or field.
    ''' </summary>
    Protected Overrides Function VerifyInnerMistake() As Boolean

        Dim app As Access.Application = Me.WorkOfficeManager.Application

        Dim db As Access.Dao.Database = Nothing
        Dim tableDefs As Access.Dao.TableDefs = Nothing
        Dim table As Access.Dao.TableDef = Nothing
        Dim fields As Access.Dao.Fields = Nothing
        Dim field As Access.Dao.Field = Nothing

        Try
            db = app.CurrentDb()
            tableDefs = db.TableDefs

            table = tableDefs.Item(TableName)
            fields = table.Fields

            field = fields.Item(FieldName)

            ' 必須
            If field.Required Then
                Return False
            End If

            ' 空文字
            If Not field.AllowZeroLength Then
                Return False
            End If

            ' ユニコード圧縮
            If Not "True".Equals(Me.GetPropertyValue(field, "UnicodeCompression")) Then
                Return False
            End If
            ' IME入力モード
            If Not "1".Equals(Me.GetPropertyValue(field, "IMEMode")) Then
                Return False
            End If
            ' IME変換モード
            If Not "0".Equals(Me.GetPropertyValue(field, "IMESentenceMode")) Then
                Return False
            End If

        Catch ex As Exception
            Return False

        Finally
            Access15Manager.ComObjectRelease(field)
            field = Nothing
            Access15Manager.ComObjectRelease(fields)
            fields = Nothing
            Access15Manager.ComObjectRelease(table)
            table = Nothing
            Access15Manager.ComObjectRelease(tableDefs)
            tableDefs = Nothing
            Access15Manager.ComObjectRelease(db)
            db = Nothing
        End Try

        Return True
    End Function

End Class
