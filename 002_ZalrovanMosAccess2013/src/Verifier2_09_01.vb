' Checks that each listed field of the course table has the expected DAO data type. SaveInner
' saves the table so the check sees the committed design. VerifyInner then looks up each field
' named in the lazily built MeanTypes dictionary and compares its Type. It returns False on the
' first mismatch. Fields in the table but not in the dictionary are not checked.
Imports Zalrovan.Mos.Core
Imports Microsoft.Office.Interop
Imports System.Collections.Generic

#Region "問題2-9-1:データ型ごとのフィールドの編集（第1章問題1-10-1の応用）"

Public Class Verifier2_09_01
    Inherits AbstractAccessVerifier


#Region "Property/Member"
    Private Const TableName As String = "講座"
    ''' <summary>
    ''' Backing store for MeanTypes, built on first access and reused by later verifications on the
    ''' same instance.
    ''' </summary>
    Private _dictionary As Dictionary(Of String, Microsoft.Office.Interop.Access.Dao.DataTypeEnum)
#End Region

#Region "Save/Verify"

    'データファイルの保存=定義ファイルの更新
    Protected Overrides Sub SaveInner()

        'オブジェクトを保存する
        Me.WorkOfficeManager.DoCmdSave(Access.AcObjectType.acTable, Verifier2_09_01.TableName)
    End Sub

    '検証するタイミングはオブジェクト保存後のため、オブジェクトの状態は考慮しなくてもよい
    Protected Overrides Function VerifyInner() As Boolean

        '-----テーブルがある
        If Not Me.WorkOfficeManager.IsExistsTable(Verifier2_09_01.TableName) Then Return False

        Dim app = Me.WorkOfficeManager.Application


        Dim db As Microsoft.Office.Interop.Access.Dao.Database = Nothing
        Dim tdfs As Microsoft.Office.Interop.Access.Dao.TableDefs = Nothing
        Dim tdf As Microsoft.Office.Interop.Access.Dao.TableDef = Nothing

        Dim flds As Microsoft.Office.Interop.Access.Dao.Fields = Nothing
        Dim fld As Microsoft.Office.Interop.Access.Dao.Field = Nothing

        Try
            db = app.CurrentDb
            tdfs = db.TableDefs
            tdf = tdfs(Verifier2_09_01.TableName)

            flds = tdf.Fields

            ' Each iteration acquires a new Field object and releases it in the inner Finally, so
            ' at most one field reference is held at a time. A listed field missing from the table
            ' makes the lookup throw out of the method.
            For Each Key In Me.MeanTypes
                Try
                    Dim fieldName As String = Key.Key
                    Dim fieldType As Microsoft.Office.Interop.Access.Dao.DataTypeEnum = Key.Value
                    fld = flds(fieldName)
                    '-----データ型が異なる場合はNG
                    If Not fld.Type = fieldType Then Return False

                Finally
                    Access15Manager.ComObjectRelease(fld)
                    fld = Nothing
                End Try
            Next
        Finally
            Access15Manager.ComObjectRelease(flds)
            flds = Nothing
            Access15Manager.ComObjectRelease(tdf)
            tdf = Nothing
            Access15Manager.ComObjectRelease(tdfs)
            tdfs = Nothing
            Access15Manager.ComObjectRelease(db)
            db = Nothing
        End Try

        Return True

    End Function


    Private ReadOnly Property MeanTypes As Dictionary(Of String, Microsoft.Office.Interop.Access.Dao.DataTypeEnum)
        Get
            ' The dictionary is built only while it is still Nothing, so the six entries are added
            ' once per instance. Add would throw if the same key were listed twice.
            If _dictionary Is Nothing Then
                _dictionary = New Dictionary(Of String, Microsoft.Office.Interop.Access.Dao.DataTypeEnum)()
                _dictionary.Add("講座コード", Access.Dao.DataTypeEnum.dbText)
                _dictionary.Add("講座名", Access.Dao.DataTypeEnum.dbText)
                _dictionary.Add("単価", Access.Dao.DataTypeEnum.dbCurrency)
                _dictionary.Add("日数", Access.Dao.DataTypeEnum.dbLong)
                _dictionary.Add("区分コード", Access.Dao.DataTypeEnum.dbText)
                _dictionary.Add("申込受付中", Access.Dao.DataTypeEnum.dbBoolean)
            End If
            Return _dictionary
        End Get
    End Property
#End Region

End Class
#End Region
