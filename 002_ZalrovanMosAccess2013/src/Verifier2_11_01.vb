' Verifies the input mask of one field in an Access table, and that the field's remaining
' properties keep their expected values. SaveInner saves the table through WorkOfficeManager.
' VerifyInner and VerifyInnerMistake each open the DAO chain CurrentDb, TableDefs, TableDef,
' Fields, Field and release it in reverse order in Finally. VerifyInner first rejects a missing
' table, while VerifyInnerMistake relies on its Catch to return False when the table or field
' cannot be read.
Imports Zalrovan.Mos.Core
Imports Microsoft.Office.Interop

Partial Public Class Verifier2_11_01
    Inherits AbstractAccessVerifier

    Private Const TableName As String = "講座"
    Private Const FieldName As String = "区分コード"

#Region "IAccessVerifierの実装"

#Region "プロパティ"

    Protected Overrides ReadOnly Property IsNeedMistakeCheckAtReal() As Boolean
        Get
            Return True
        End Get
    End Property

#End Region


#Region "メソッド"
    Protected Overrides Sub SaveInner()
        WorkOfficeManager.DoCmdSave(Access.AcObjectType.acTable, TableName)
    End Sub

    Protected Overrides Function VerifyInner() As Boolean
        If Not (WorkOfficeManager.IsExistsTable(TableName)) Then
            Return False
        End If
        Dim Ac As Access.Application = WorkOfficeManager.Application
        Dim db As Access.Dao.Database = Nothing
        Dim tbds As Access.Dao.TableDefs = Nothing
        Dim tbd As Access.Dao.TableDef = Nothing
        Dim fds As Access.Dao.Fields = Nothing
        Dim fd As Access.Dao.Field = Nothing
        Try
            db = Ac.CurrentDb
            tbds = db.TableDefs
            tbd = tbds(TableName)
            fds = tbd.Fields
            fd = fds(FieldName)
            ' The mask is read straight from the Properties collection and must equal "L" exactly.
            ' VerifyInner has no Catch, so an error raised while reading it leaves the method
            ' instead of returning False.
            If Not (fd.Properties("InputMask").Value = "L") Then
                Return False
            End If
        Finally
            Access15Manager.ComObjectRelease(fd)
            fd = Nothing
            Access15Manager.ComObjectRelease(fds)
            fds = Nothing
            Access15Manager.ComObjectRelease(tbd)
            tbd = Nothing
            Access15Manager.ComObjectRelease(tbds)
            tbds = Nothing
            Access15Manager.ComObjectRelease(db)
            db = Nothing
        End Try
        Return True
    End Function

    Protected Overrides Function VerifyInnerMistake() As Boolean
        Dim Ac As Access.Application = WorkOfficeManager.Application
        Dim db As Access.Dao.Database = Nothing
        Dim tbds As Access.Dao.TableDefs = Nothing
        Dim tbd As Access.Dao.TableDef = Nothing
        Dim fds As Access.Dao.Fields = Nothing
        Dim fd As Access.Dao.Field = Nothing
        Try
            db = Ac.CurrentDb
            tbds = db.TableDefs
            tbd = tbds(TableName)
            fds = tbd.Fields
            fd = fds(FieldName)
            '基本設定タブ
            'フィールドサイズの設定
            If Not (fd.Size = 1) Then
                ' Reached when the size is anything but 1, for example 2. The ElseIf chain stops
                ' at the first mismatch, so the later properties are not examined.
                Return False
                '書式の設定
            ElseIf Not (String.IsNullOrEmpty(GetPropertyValue(fd, "Format"))) Then
                Return False
                'キャプションの設定
            ElseIf Not (String.IsNullOrEmpty(GetPropertyValue(fd, "Caption"))) Then
                Return False
                '規定値の設定
            ElseIf Not (String.IsNullOrEmpty(fd.DefaultValue)) Then
                ' Reached when the field has any default value. Unlike the check elsewhere that
                ' requires a default of "0", this field must have none at all.
                Return False
                '入力規則にエラー メッセージを設定する
            ElseIf Not (String.IsNullOrEmpty(fd.ValidationText)) Then
                Return False
            End If
        Catch ex As Exception
            ' Any exception, such as a missing table or field, counts as a failed check rather
            ' than propagating to the caller.
            Return False
        Finally
            Access15Manager.ComObjectRelease(fd)
            fd = Nothing
            Access15Manager.ComObjectRelease(fds)
            fds = Nothing
            Access15Manager.ComObjectRelease(tbd)
            tbd = Nothing
            Access15Manager.ComObjectRelease(tbds)
            tbds = Nothing
            Access15Manager.ComObjectRelease(db)
            db = Nothing
        End Try
        Return True
    End Function
#End Region
#End Region


End Class
