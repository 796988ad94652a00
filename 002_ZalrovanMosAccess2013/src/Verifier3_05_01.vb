Imports System
Imports System.Diagnostics.CodeAnalysis
Imports Microsoft.Office.Interop

Imports Zalrovan.Mos.Core

''' <summary>
''' 採点処理クラス。
''' </summary>
''' <remarks>
''' データベースの保存場所を指定してアクセス2013が起動され、テーブル[運賃一覧]が作成されている状態で実行されることが前提。
''' </remarks>
Public Class Verifier3_05_01
    Inherits AbstractAccessVerifier

    ''' <summary>
    ''' Same table name as the other verifier's, checked here through a different field.
    ''' </summary>
    Private Const TableName As String = "顧客"
    ''' <summary>
    ''' Field whose size, display properties, validation and default value are checked; a missing
    ''' field makes the lookup throw.
    ''' </summary>
    Private Const FieldName As String = "区分"
    ''' <summary>
    ''' The expected default includes the quote marks: the literal """C""" is three characters
    ''' (quote, C, quote), so a stored default of a bare C does not match.
    ''' </summary>
    Private Const MeanDefaultValue As String = """C"""

#Region "基底クラスの実装"

    ''' <summary>
    ''' 実環境でミステイク判定が必要かどうか
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides ReadOnly Property IsNeedMistakeCheckAtReal As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' ミステイク判定で閉じるなど後処理を行う（Microsoft Office Access 2013固有）
    ''' </summary>
    ''' <remarks>
    ''' 採点で開くなどの処理が必要に場合、クラス変数に保存するなどの対処が必要。
    ''' </remarks>
    Protected Overrides Sub SaveInner()

        ' テーブル[運賃一覧]を保存する
        Me.WorkOfficeManager.DoCmdSave(Microsoft.Office.Interop.Access.AcObjectType.acTable, TableName)
    End Sub

    ''' <summary>
    ''' ミステイク判定内部処理（Microsoft Office Access 2013固有）
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Function VerifyInnerMistake() As Boolean

        ' テーブル[運賃一覧]がない場合、採点対象外なのでミステイク判定を終了
        If Not Me.WorkOfficeManager.IsExistsTable(TableName) Then
            ' Only absence stops this check; an open table is still inspected.
            Return False
        End If

        Dim app As Microsoft.Office.Interop.Access.Application = Me.WorkOfficeManager.Application
        Dim db As Microsoft.Office.Interop.Access.Dao.Database = Nothing
        Dim tblDefs As Microsoft.Office.Interop.Access.Dao.TableDefs = Nothing
        Dim tblDef As Microsoft.Office.Interop.Access.Dao.TableDef = Nothing
        Dim flds As Microsoft.Office.Interop.Access.Dao.Fields = Nothing
        Dim fld As Microsoft.Office.Interop.Access.Dao.Field = Nothing
        Try
            db = app.CurrentDb()
            tblDefs = db.TableDefs
            tblDef = tblDefs(TableName)
            flds = tblDef.Fields
            fld = flds(FieldName)

            ' フィールド[区分]について「フィールドサイズ」が指定の値でない場合、ミステイク
            If fld.Size <> 1 Then
                ' Size must be exactly 1; for example, a field left at size 255 returns False
                ' here.
                Return False
            End If

            ' 指定のプロパティ（書式）が設定されている場合、ミステイク
            If Not String.IsNullOrEmpty(Me.GetPropertyValue(fld, "Format")) Then
                ' Format counts as set only when GetPropertyValue returns a non-empty string;
                ' Nothing and "" both pass.
                Return False
            End If

            ' 指定のプロパティ（見出し）が設定されている場合、ミステイク
            If Not String.IsNullOrEmpty(Me.GetPropertyValue(fld, "Caption")) Then
                Return False
            End If

            ' 指定のプロパティ（入力整合性チェック）が設定されている場合、ミステイク
            If Not String.IsNullOrEmpty(fld.ValidationRule) Then
                ' ValidationRule and ValidationText are read straight from the Field, unlike
                ' Format and Caption, which go through GetPropertyValue.
                Return False
            End If

            ' 指定のプロパティ（入力整合性チェックメッセージ）が設定されている場合、ミステイク
            If Not String.IsNullOrEmpty(fld.ValidationText) Then
                ' Any one of the five checks failing returns False; all five must hold to reach
                ' Return True.
                Return False
            End If
        Finally
            ' Release runs in the reverse order of the lookups: the field first, the database
            ' last.
            Access15Manager.ComObjectRelease(fld)
            fld = Nothing
            Access15Manager.ComObjectRelease(flds)
            flds = Nothing
            Access15Manager.ComObjectRelease(tblDef)
            tblDef = Nothing
            Access15Manager.ComObjectRelease(tblDefs)
            tblDefs = Nothing
            Access15Manager.ComObjectRelease(db)
            db = Nothing
        End Try

        ' デフォルトでは、ミステイク判定結果はtrueとする
        Return True
    End Function

    ''' <summary>
    ''' 採点内部処理（Microsoft Office Access 2013固有）
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Function VerifyInner() As Boolean

        ' テーブル[運賃一覧]がない場合、採点対象外なので採点終了
        If Not Me.WorkOfficeManager.IsExistsTable(TableName) Then
            ' A missing table fails the grade before any DAO object is obtained.
            Return False
        End If

        Dim app As Microsoft.Office.Interop.Access.Application = Me.WorkOfficeManager.Application
        Dim db As Microsoft.Office.Interop.Access.Dao.Database = Nothing
        Dim tblDefs As Microsoft.Office.Interop.Access.Dao.TableDefs = Nothing
        Dim tblDef As Microsoft.Office.Interop.Access.Dao.TableDef = Nothing
        Dim flds As Microsoft.Office.Interop.Access.Dao.Fields = Nothing
        Dim fld As Microsoft.Office.Interop.Access.Dao.Field = Nothing
        Try
            db = app.CurrentDb()
            tblDefs = db.TableDefs
            tblDef = tblDefs(TableName)
            flds = tblDef.Fields
            fld = flds(FieldName)

            ' フィールド[区分]について「規定値」が指定された値でない場合、不正
            If Not Object.Equals(MeanDefaultValue, fld.DefaultValue) Then
                ' Object.Equals compares the string contents exactly, so "c" in lower case or C
                ' without quotes fails, and a Nothing default never equals the constant.
                Return False
            End If
        Finally
            Access15Manager.ComObjectRelease(fld)
            fld = Nothing
            Access15Manager.ComObjectRelease(flds)
            flds = Nothing
            Access15Manager.ComObjectRelease(tblDef)
            tblDef = Nothing
            Access15Manager.ComObjectRelease(tblDefs)
            tblDefs = Nothing
            Access15Manager.ComObjectRelease(db)
            db = Nothing
        End Try

        ' 採点結果を返す
        Return True
    End Function

#End Region

End Class
