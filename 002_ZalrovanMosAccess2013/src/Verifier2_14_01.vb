Imports System.Linq
Imports Zalrovan.Mos.Core
Imports Microsoft.Office.Interop


Partial Public Class Verifier2_14_01
    Inherits AbstractAccessVerifier

    ''' <summary>
    ''' The table and field names are shared by SaveInner, VerifyInner and VerifyInnerMistake, so
    ''' all three act on the same table design and the same field.
    ''' </summary>
    Private Const TableName As String = "申込"
    Private Const FieldName As String = "支払方法"

#Region "IAccessVerifierの実装"

#Region "プロパティ"
    ''' <summary>
    ''' This verifier always answers True here; the base class decides what that flag triggers.
    ''' </summary>
    Protected Overrides ReadOnly Property IsNeedMistakeCheckAtReal() As Boolean
        Get
            Return True
        End Get
    End Property
#End Region


#Region "メソッド"
    ''' <summary>
    ''' Saves the table design so the DAO reads below see the learner's edits.
    ''' </summary>
    Protected Overrides Sub SaveInner()
        WorkOfficeManager.DoCmdSave(Access.AcObjectType.acTable, TableName)
    End Sub

    ''' <summary>
    ''' Passes exactly when the field's Required property is on.
    ''' </summary>
    Protected Overrides Function VerifyInner() As Boolean
        ' A missing table yields False before any DAO object is opened, so there is nothing to
        ' release on this path.
        If Not (WorkOfficeManager.IsExistsTable(TableName)) Then
            Return False
        End If
        Dim Ac As Access.Application = WorkOfficeManager.Application
        Dim db As Access.Dao.Database = Nothing
        Dim tbds As Access.Dao.TableDefs = Nothing
        Dim tbd As Access.Dao.TableDef = Nothing
        Dim fds As Access.Dao.Fields = Nothing
        Dim fd As Access.Dao.Field = Nothing
        ' There is no Catch, so a missing field or any other DAO error propagates to the caller,
        ' unlike VerifyInnerMistake, which turns failures into False.
        Try
            db = Ac.CurrentDb
            tbds = db.TableDefs
            tbd = tbds(TableName)
            fds = tbd.Fields
            fd = fds(FieldName)
            ' Required is read before the Finally releases fd, so the cleanup does not affect
            ' the returned value.
            Return fd.Required
        Finally
            ' Objects are released child first, in reverse order of acquisition, and each
            ' reference is cleared so nothing keeps the COM object alive.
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
    End Function

    ''' <summary>
    ''' Returns True when zero-length strings are allowed, the table's index count fits the
    ''' mode, and the IME-related properties read "True", "1" and "0". Any exception returns
    ''' False.
    ''' </summary>
    Protected Overrides Function VerifyInnerMistake() As Boolean
        ' No existence check is made here; a missing table throws at the TableDefs lookup, and the
        ' Catch turns that into False.
        Dim Ac As Access.Application = WorkOfficeManager.Application
        Dim idxs As Access.Dao.Indexes = Nothing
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
            '採用部署[TEXT]フィールドのプロパティを設定します。
            '基本設定タブ
            idxs = tbd.Indexes
            If Not (fd.AllowZeroLength) Then
                Return False
            ElseIf Mode = TestMode.Basic Then
                '作成設定でインデックスの設定
                If Not (idxs.Count = 4) Then
                    Return False
                End If
            Else
                'プライマリキーの設定
                If (idxs.Count <> 4 AndAlso idxs.Count <> 5) Then
                    Return False
                End If
            End If

            '日本語入力タブ
            '「使用漢字に変換(ユニコード文字)」を[はい]にする
            If Not ("True".Equals(GetPropertyValue(fd, "UnicodeCompression"))) Then
                Return False
            ElseIf Not ("1".Equals(GetPropertyValue(fd, "IMEMode"))) Then
                Return False
            ElseIf Not ("0".Equals(GetPropertyValue(fd, "IMESentenceMode"))) Then
                Return False

            End If
        Catch ex As Exception
            ' Any exception, including a failed property lookup, counts as a failed check; the
            ' Finally still runs.
            Return False
        Finally
            ' The Indexes collection was acquired last, so it is released first.
            Access15Manager.ComObjectRelease(idxs)
            idxs = Nothing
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
        ' This is reached only when every check passes without an exception.
        Return True
    End Function
#End Region
#End Region


End Class
