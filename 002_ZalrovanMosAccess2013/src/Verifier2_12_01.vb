' Checks the default value and display control of one field in an Access table, and in the mistake
' check its required and zero-length settings plus the table's index count. VerifyInner rejects a
' missing table, and also a table that WorkOfficeManager reports as loaded, before reading the
' field through DAO. VerifyInnerMistake reads the same field and the table's Indexes collection.
' SaveInner does nothing, so no save is issued for these checks. COM objects are released
' innermost first in each Finally block.
Imports System.Linq
Imports Zalrovan.Mos.Core
Imports Microsoft.Office.Interop


Partial Public Class Verifier2_12_01
    Inherits AbstractAccessVerifier

    Private Const TableName As String = "講座"
    Private Const FieldName As String = "申込受付中"
    Private Const DefaultValue As String = "Yes"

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
    End Sub

    Protected Overrides Function VerifyInner() As Boolean
        If Not (WorkOfficeManager.IsExistsTable(TableName)) Then
            Return False
        ElseIf WorkOfficeManager.IsLoadedTable(TableName) Then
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
            ' The default is compared as text with "Yes" using ordinal, case-sensitive equality,
            ' so a default rendered as "yes" fails.
            If Not (DefaultValue.Equals(fd.DefaultValue.ToString())) Then
                Return False
            ElseIf Not (CStr(106).Equals(GetPropertyValue(fd, "DisplayControl"))) Then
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
            '更新履歴_日付TEXTのプロパティを設定してください。
            '基本設定タブ
            '・[必須]プロパティを[はい]に設定する
            If Not (fd.Required) Then
                ' The field must be required and must not allow zero-length strings. The chain
                ' stops at the first of these that fails, before the index count is looked at.
                Return False
            ElseIf fd.AllowZeroLength Then
                '・[長さゼロの文字列]プロパティを[いいえ]に設定する
                Return False
            ElseIf Me.Mode = TestMode.Basic Then
                '作成設定でインデックスの設定
                If Not (tbd.Indexes.Count = 3) Then
                    ' Reached in Basic mode when the count is not exactly three. In any other mode
                    ' the branch below accepts three or four, so a table with four indexes fails
                    ' only in Basic mode.
                    Return False
                End If
            Else
                'プライマリキーの設定
                If (tbd.Indexes.Count <> 3 AndAlso tbd.Indexes.Count <> 4) Then
                    Return False
                End If
            End If

        Catch ex As Exception
            ' Errors, including a missing table or field, turn into False here.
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
