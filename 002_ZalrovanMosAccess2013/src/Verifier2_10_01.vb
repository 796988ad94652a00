' Checks one field's settings in an Access table through DAO. SaveInner asks WorkOfficeManager to
' save the table. VerifyInner confirms the field's validation rule, and VerifyInnerMistake
' confirms that other field properties were left as expected. Both checks walk the same chain from
' CurrentDb through TableDefs, TableDef and Fields to the Field, holding each COM object in its
' own variable so the Finally block can release them innermost first. VerifyInner lets exceptions
' leave the method, whereas VerifyInnerMistake turns any exception into False.
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports Zalrovan.Mos.Core
Imports Microsoft.Office.Interop

Partial Public Class Verifier2_10_01
    Inherits AbstractAccessVerifier

    Private Const TableName As String = "講座"
    Private Const FieldName As String = "日数"
    ''' <summary>
    ''' The field's rule is compared with this value after all spaces are removed, so a rule typed
    ''' as "Between 1 And 30" matches. "between 1 and 30" does not match, because the string
    ''' comparison is case-sensitive.
    ''' </summary>
    Private Const MeanValidationRule As String = "Between1And30"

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
        ' A missing table fails here before any DAO object is opened, so nothing needs releasing
        ' on this path.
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
            ' Only the character produced by Space(1) is stripped, so tabs or other whitespace
            ' inside the rule still cause a mismatch.
            If Not (fd.ValidationRule.Replace(Space(1), String.Empty) = MeanValidationRule) Then
                Return False
            End If
        Finally
            ' This runs after the early Return False above as well, so every reference is released
            ' whichever way the method exits.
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
            '・書式の設定
            If Not (String.IsNullOrEmpty(GetPropertyValue(fd, "Format"))) Then
                Return False
                '・入力値マスクの設定
            ElseIf Not (String.IsNullOrEmpty(GetPropertyValue(fd, "InputMask"))) Then
                Return False
                '・キャプションの設定
            ElseIf Not (String.IsNullOrEmpty(GetPropertyValue(fd, "Caption"))) Then
                Return False

                '・規定値の設定
            ElseIf fd.DefaultValue Is Nothing Then
                ' Nothing is tested first so that the ToString call below cannot fail; after that,
                ' only a default that renders as "0" passes.
                Return False
            ElseIf Not (fd.DefaultValue.ToString = "0") Then
                Return False
                '入力規則にエラー メッセージを設定する
            ElseIf Not (String.IsNullOrEmpty(fd.ValidationText)) Then
                Return False
            End If
        Catch ex As Exception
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
