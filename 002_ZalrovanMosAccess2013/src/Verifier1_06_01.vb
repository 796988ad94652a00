' Verifies the 会議室名 field of the 会議室 table in two ways. VerifyInner passes when the table has a
' unique index built on that field alone. IsNeedMistakeCheckAtReal returns True, and
' VerifyInnerMistake checks the field's own settings: not required, zero-length allowed and
' UnicodeCompression on. SaveInner saves the table with DoCmdSave. Both checks release their DAO
' objects in Finally blocks, innermost first.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Access.Dao
Imports Zalrovan.Mos.Core

''' <summary>
''' Verifier1_06_01
''' </summary>
Public Class Verifier1_06_01
    Inherits AbstractAccessVerifier

    Private Const TableName As String = "会議室"
    Private Const FieldName As String = "会議室名"

    ''' <summary>
    ''' Microsoft社の実データに対して検証を行うならTrue.
    ''' もし、「データを見て適切な制約を指定する」タイプの検証なら、Microsoft社実データを検証する意味が無いため、
    ''' その場合、こちらのプロパティをFalseに設定して、VerifyInnerMistakeメソッドをOverrideしてください.
    ''' </summary>
    Protected Overrides ReadOnly Property IsNeedMistakeCheckAtReal() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' 実データへの保存を行います.
    ''' </summary>
    Protected Overrides Sub SaveInner()
        Me.WorkOfficeManager.DoCmdSave(Access.AcObjectType.acTable, Me.TableName)
    End Sub

    ''' <summary>
    ''' 検証対象がマイクロソフト社の実データであった場合、使用者のミスと判定されるときの検証メソッド.
    ''' </summary>
    ''' <returns>True:検証OK. False:検証NG.</returns>
    Protected Overrides Function VerifyInnerMistake() As Boolean
        Dim app As Microsoft.Office.Interop.Access.Application = Me.WorkOfficeManager.Application

        Dim db As Database = Nothing
        Dim tableDefs As TableDefs = Nothing
        Dim tableDef As TableDef = Nothing
        Dim fields As Fields = Nothing
        Dim field As Field = Nothing

        Try
            db = app.CurrentDb()
            tableDefs = db.TableDefs
            tableDef = tableDefs.Item(Me.TableName)
            fields = tableDef.Fields
            field = fields.Item(Me.FieldName)

            ' All three settings must hold: Required False, AllowZeroLength True and the
            ' UnicodeCompression property True; the first that differs returns False.
            If field.Required = True Then
                Return False
            End If
            If field.AllowZeroLength = False Then
                Return False
            End If
            ' The property is read by name from the field's Properties collection and converted
            ' with CType; if it is absent or not convertible the exception is caught below and the
            ' check fails.
            If CType(field.Properties.Item("UnicodeCompression").Value, Boolean) = False Then
                Return False
            End If

        Catch ex As Exception
            Return False
        Finally
            Access15Manager.ComObjectRelease(field)
            field = Nothing
            Access15Manager.ComObjectRelease(fields)
            fields = Nothing
            Access15Manager.ComObjectRelease(tableDef)
            tableDef = Nothing
            Access15Manager.ComObjectRelease(tableDefs)
            tableDefs = Nothing
            Access15Manager.ComObjectRelease(db)
            db = Nothing
        End Try

        Return True
    End Function

    ''' <summary>
    ''' データ構造の検証を行います.
    ''' </summary>
    ''' <returns>True:検証OK. False:検証NG.</returns>
    Protected Overrides Function VerifyInner() As Boolean
        Dim app As Microsoft.Office.Interop.Access.Application = Me.WorkOfficeManager.Application

        Dim db As Database = Nothing
        Dim tableDefs As TableDefs = Nothing
        Dim tableDef As TableDef = Nothing
        Dim indexes As Indexes = Nothing
        ' Once set, retFlg is never cleared and the loop does not stop early, so every index is
        ' examined and any one qualifying index is enough.
        Dim retFlg As Boolean = False

        Try
            db = app.CurrentDb()
            tableDefs = db.TableDefs
            tableDef = tableDefs.Item(Me.TableName)
            indexes = tableDef.Indexes

            For index As Integer = 0 To indexes.Count - 1 Step 1
                Dim idx As Index = Nothing

                Try
                    idx = indexes.Item(index)

                    ' A non-unique index is skipped; for example, a plain index on 会議室名 alone
                    ' leaves retFlg False.
                    If idx.Unique = False Then
                        Continue For
                    End If

                    Dim fields = Nothing
                    Dim field As Field = Nothing
                    Try
                        fields = idx.Fields
                        ' A multi-field unique index that merely includes 会議室名 does not count,
                        ' because Count must be exactly 1 before fields.Item(0) is read.
                        If (fields.Count = 1) = False Then
                            Continue For
                        End If
                        field = fields.Item(0)

                        If field.Name <> Me.FieldName Then
                            Continue For
                        End If

                        retFlg = True

                    Finally
                        Access15Manager.ComObjectRelease(field)
                        field = Nothing
                        Access15Manager.ComObjectRelease(fields)
                        fields = Nothing
                    End Try
                Finally
                    Access15Manager.ComObjectRelease(idx)
                    idx = Nothing
                End Try
            Next index
        Finally
            Access15Manager.ComObjectRelease(indexes)
            indexes = Nothing
            Access15Manager.ComObjectRelease(tableDef)
            tableDef = Nothing
            Access15Manager.ComObjectRelease(tableDefs)
            tableDefs = Nothing
            Access15Manager.ComObjectRelease(db)
            db = Nothing
        End Try

        Return retFlg
    End Function
End Class
