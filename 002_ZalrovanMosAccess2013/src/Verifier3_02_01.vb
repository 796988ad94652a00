' Grades an Access task on the 区分 table: VerifyInner checks the table's structure, and
' VerifyInnerMistake checks that field properties were left at their defaults. Both methods first
' require the table to exist and not be open. Each then walks the DAO chain from CurrentDb through
' TableDefs to Fields and hands every object it obtained to Access15Manager.ComObjectRelease in a
' Finally block, even on an early Return. VerifyInner passes only when 区分 is a text field of size
' 1 that comes before 区分名, 区分名 is a text field of size MeanField2Size, and 区分 alone is the primary
' key. In Teacher mode the table must also have exactly two fields.
Imports System
Imports System.Collections.Generic
Imports System.Diagnostics.CodeAnalysis
Imports Microsoft.Office.Interop

Imports Zalrovan.Mos.Core

''' <summary>
''' 採点処理クラス。
''' </summary>
''' <remarks>
''' データベースの保存場所を指定してアクセス2013が起動され、テーブル[運賃一覧]が作成されている状態で実行されることが前提。
''' </remarks>
Public Class Verifier3_02_01
    Inherits AbstractAccessVerifier

    ''' <summary>
    ''' TableName and Field1Name share the value 区分, so the table and its key field have the same
    ''' name; the code looks them up in different collections (TableDefs and Fields).
    ''' </summary>
    Private Const TableName As String = "区分"
    Private Const Field1Name As String = "区分"
    Private Const Field2Name As String = "区分名"
    ''' <summary>
    ''' Expected Size of the 区分名 text field; the 区分 text field must instead have size 1, a literal
    ''' written in VerifyInner.
    ''' </summary>
    Private Const MeanField2Size As Integer = 10

#Region "基底クラスの実装"

    ''' <summary>
    ''' 実環境でミステイク判定が必要かどうか
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides ReadOnly Property IsNeedMistakeCheckAtReal As Boolean
        Get
            ' Constant True; VerifyInnerMistake below is the check this class supplies for that
            ' case.
            Return True
        End Get
    End Property

    ''' <summary>
    ''' ミステイク判定で閉じるなど後処理を行う（Microsoft Office Access 2013固有）
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub SaveInner()
    End Sub

    ''' <summary>
    ''' ミステイク判定内部処理（Microsoft Office Access 2013固有）
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Function VerifyInnerMistake() As Boolean

        ' テーブル[運賃一覧]が開かれている場合、採点対象外なのでミステイク判定を終了
        If Not Me.WorkOfficeManager.IsExistsTable(TableName) _
            OrElse Me.WorkOfficeManager.IsLoadedTable(TableName) Then

            ' Returning before the Try means no DAO object has been obtained yet, so nothing needs
            ' releasing on this path.
            Return False
        End If

        ' app is not passed to ComObjectRelease in the Finally block; only the objects obtained
        ' from it are.
        Dim app As Microsoft.Office.Interop.Access.Application = Me.WorkOfficeManager.Application
        Dim db As Microsoft.Office.Interop.Access.Dao.Database = Nothing
        Dim tblDefs As Microsoft.Office.Interop.Access.Dao.TableDefs = Nothing
        Dim tblDef As Microsoft.Office.Interop.Access.Dao.TableDef = Nothing
        Dim flds As Microsoft.Office.Interop.Access.Dao.Fields = Nothing
        Dim idxs As Microsoft.Office.Interop.Access.Dao.Indexes = Nothing
        Dim fld1 As Microsoft.Office.Interop.Access.Dao.Field = Nothing
        Dim fld2 As Microsoft.Office.Interop.Access.Dao.Field = Nothing
        ' Each object comes from the one before it, so an exception at any step leaves the later
        ' variables still Nothing when the Finally block runs.
        Try
            db = app.CurrentDb()
            tblDefs = db.TableDefs
            ' Indexing by name relies on the guard above having confirmed the table exists.
            tblDef = tblDefs(TableName)
            flds = tblDef.Fields
            fld1 = flds(Field1Name)
            fld2 = flds(Field2Name)

            ' 指定のプロパティ（書式）が設定されている場合、ミステイク
            If Not String.IsNullOrEmpty(Me.GetPropertyValue(fld1, "Format")) _
                OrElse Not String.IsNullOrEmpty(Me.GetPropertyValue(fld2, "Format")) Then

                ' Each property is tested on 区分 and then on 区分名, and the first non-empty value
                ' among Format, InputMask, Caption, DefaultValue, ValidationRule and
                ' ValidationText returns False; the order only decides which test stops first,
                ' since every failure gives the same result.
                Return False
            End If

            ' 指定のプロパティ（定型入力）が設定されている場合、ミステイク
            If Not String.IsNullOrEmpty(Me.GetPropertyValue(fld1, "InputMask")) _
                OrElse Not String.IsNullOrEmpty(Me.GetPropertyValue(fld2, "InputMask")) Then

                Return False
            End If

            ' 指定のプロパティ（見出し）が設定されている場合、ミステイク
            If Not String.IsNullOrEmpty(Me.GetPropertyValue(fld1, "Caption")) _
                OrElse Not String.IsNullOrEmpty(Me.GetPropertyValue(fld2, "Caption")) Then

                Return False
            End If

            ' 規定値が設定されている場合、ミステイク
            If Not String.IsNullOrEmpty(fld1.DefaultValue) _
                OrElse Not String.IsNullOrEmpty(fld2.DefaultValue) Then

                ' DefaultValue, ValidationRule and ValidationText are members of the DAO Field and
                ' are read directly, whereas Format, InputMask and Caption are read by name
                ' through GetPropertyValue.
                Return False
            End If

            ' 指定のプロパティ（入力整合性チェック）が設定されている場合、ミステイク
            If Not String.IsNullOrEmpty(fld1.ValidationRule) OrElse Not String.IsNullOrEmpty(fld2.ValidationRule) Then
                Return False
            End If

            ' 指定のプロパティ（入力整合性チェックメッセージ）が設定されている場合、ミステイク
            If Not String.IsNullOrEmpty(fld1.ValidationText) OrElse Not String.IsNullOrEmpty(fld2.ValidationText) Then
                Return False
            End If
        Finally
            ' Release runs from child to parent: the two fields, the Fields collection, the
            ' TableDef, its collection, then the database, with each reference set to Nothing
            ' afterward.
            Access15Manager.ComObjectRelease(fld1)
            fld1 = Nothing
            Access15Manager.ComObjectRelease(fld2)
            fld2 = Nothing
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

        ' テーブル[運賃一覧]が開かれている場合、採点対象外なので採点終了
        If Not Me.WorkOfficeManager.IsExistsTable(TableName) _
            OrElse Me.WorkOfficeManager.IsLoadedTable(TableName) Then

            ' Same exists-and-not-open guard as VerifyInnerMistake, so an open table also fails
            ' grading.
            Return False
        End If

        Dim app As Microsoft.Office.Interop.Access.Application = Me.WorkOfficeManager.Application
        Dim db As Microsoft.Office.Interop.Access.Dao.Database = Nothing
        Dim tblDefs As Microsoft.Office.Interop.Access.Dao.TableDefs = Nothing
        Dim tblDef As Microsoft.Office.Interop.Access.Dao.TableDef = Nothing
        Dim flds As Microsoft.Office.Interop.Access.Dao.Fields = Nothing
        ' idxs is declared outside the Try so the Finally block can release the Indexes
        ' collection, which is fetched late in the method and is still Nothing if an earlier
        ' Return fires.
        Dim idxs As Microsoft.Office.Interop.Access.Dao.Indexes = Nothing
        Try
            db = app.CurrentDb()
            tblDefs = db.TableDefs
            tblDef = tblDefs(TableName)
            flds = tblDef.Fields

            ' Only in Teacher mode is the total field count fixed at 2; in other modes, extra
            ' fields are tolerated as long as the two named fields pass the checks below.
            If Me.Mode = TestMode.Teacher Then
                ' 列数が2じゃないと不正
                If flds.Count <> 2 Then
                    Return False
                End If
            End If

            ' 指定フィールドのデータ型とフィールドサイズをチェック

            ' 2つのフィールドがテキスト型である
            Dim fld As Microsoft.Office.Interop.Access.Dao.Field
            ' fld1 and fld2 are Booleans here, not DAO Fields as in VerifyInnerMistake; each is
            ' set when its named field is found as text (DAO type 10, dbText) with the expected
            ' size.
            Dim fld1 As Boolean = False
            Dim fld2 As Boolean = False
            ' Collects the names of accepted fields in the Fields collection's order, which the
            ' order check below relies on.
            Dim fldNameList As New List(Of String)()
            For i As Integer = 0 To flds.Count - 1
                fld = Nothing
                Try
                    fld = flds(i)
                    If Field1Name.Equals(fld.Name) Then
                        ' 必須チェック
                        If fld.Type = 10 Then
                            ' フィールドサイズが1 でない
                            If fld.Size <> 1 Then
                                ' Exit For on a wrong size leaves that field's flag False, so the
                                ' both-flags test below returns False; for example, 区分 as text
                                ' with size 2 stops the loop and fails grading. The Finally still
                                ' releases fld.
                                Exit For
                            End If
                            ' A field with the right name but a non-text type is skipped without
                            ' exiting, so its flag stays False and grading fails the same way.
                            fld1 = True
                            fldNameList.Add(fld.Name)
                        End If
                    ElseIf Field2Name.Equals(fld.Name) Then
                        ' 必須チェック
                        If fld.Type = 10 Then
                            ' フィールドサイズが指定のサイズでない
                            If fld.Size <> MeanField2Size Then
                                Exit For
                            End If
                            fld2 = True
                            fldNameList.Add(fld.Name)
                        End If
                    End If
                Finally
                    ' Runs on every iteration, including the Exit For paths, so each Field taken
                    ' from flds(i) is released.
                    Access15Manager.ComObjectRelease(fld)
                    fld = Nothing
                End Try
            Next i
            ' すでにフィールドは2つ確保されている前提の正解データであるため
            ' 必須のフィールドが存在しなければ不正
            If Not fld1 OrElse Not fld2 Then
                Return False
            End If

            ' フィールドの順序をチェック
            If Not fldNameList(0).Equals(Field1Name) Then
                ' Once both flags are set, fldNameList holds exactly the two names, so index 0 is
                ' whichever came first; fields ordered 区分名, 区分 give [区分名, 区分] and return False
                ' here.
                Return False
            End If

            ' Set only when some index is unique and primary and covers the single field 区分; other
            ' indexes are skipped.
            Dim pri As Boolean = False
            idxs = tblDef.Indexes
            For i As Integer = 0 To idxs.Count - 1
                Dim idx As Microsoft.Office.Interop.Access.Dao.Index = Nothing
                Try
                    ' Continue For inside these Try blocks still runs both Finally blocks, so f
                    ' and idx are released before the next index is read.
                    idx = idxs(i)
                    ' インデックス一意がない場合は、ダメ
                    If Not idx.Unique Then
                        Continue For
                    End If
                    ' プライマリキーでない場合は、ダメ
                    If Not idx.Primary Then
                        Continue For
                    End If

                    ' Declared As Object, so Count and f(0).Name are resolved late-bound at run
                    ' time.
                    Dim f As Object = Nothing
                    Try
                        f = idx.Fields
                        ' フィールドが一つでない場合は、ダメ
                        If f.Count <> 1 Then
                            Continue For
                        End If
                        ' 顧客番号でない場合は、ダメ
                        If f(0).Name <> Field1Name Then
                            Continue For
                        End If

                        pri = True
                    Finally
                        Access15Manager.ComObjectRelease(f)
                        f = Nothing
                    End Try
                Finally
                    Access15Manager.ComObjectRelease(idx)
                    idx = Nothing
                End Try
            Next i
            ' プライマリキーでないなら、ダメ
            If Not pri Then
                Return False
            End If
        Finally
            ' Same child-to-parent release as in VerifyInnerMistake, starting with the Indexes
            ' collection.
            Access15Manager.ComObjectRelease(idxs)
            idxs = Nothing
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
