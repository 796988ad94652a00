' Checks that the table has a non-unique index built on one field alone, and that this field's
' other properties keep their expected values. VerifyInner walks the Indexes collection, releasing
' each index and its field list inside the loop, then releases the table chain in its outer
' Finally. VerifyInnerMistake reads the field through the Fields collection and compares several
' properties as strings from GetPropertyValue. A missing table fails VerifyInner early, while
' VerifyInnerMistake catches any exception and returns False.
Imports System.Linq
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports Zalrovan.Mos.Core
Imports Microsoft.Office.Interop

Partial Public Class Verifier2_13_01
    Inherits AbstractAccessVerifier

    Private Const TableName As String = "講座"
    Private Const FieldName As String = "講座名"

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
        Dim inds As Access.Dao.Indexes = Nothing
        ' This starts False and is only ever set to True, so one matching index anywhere in the
        ' collection is enough, and later indexes cannot undo it.
        Dim result As Boolean = False
        Try
            db = Ac.CurrentDb
            tbds = db.TableDefs
            tbd = tbds(TableName)
            inds = tbd.Indexes
            For i As Integer = 0 To inds.Count - 1
                Dim ind As Access.Dao.Index = Nothing
                Try
                    ind = inds(i)
                    ' Unique indexes, including a primary key, are skipped.
                    If ind.Unique = False Then
                        ' Declared as Object, so Count, the default indexer and Name below are
                        ' resolved by late binding at run time.
                        Dim fds As Object = Nothing
                        Try
                            fds = ind.Fields
                            ' A composite index fails this test even when it includes the named
                            ' field. Continue For still runs both Finally blocks, so fds and ind
                            ' are released before the next index.
                            If Not (fds.Count = 1) Then
                                Continue For
                            End If
                            If Not (fds(0).Name = FieldName) Then
                                Continue For
                            End If
                            result = True
                        Finally
                            Access15Manager.ComObjectRelease(fds)
                            fds = Nothing
                        End Try
                    End If
                Finally
                    Access15Manager.ComObjectRelease(ind)
                    ind = Nothing
                End Try
            Next
        Finally
            Access15Manager.ComObjectRelease(inds)
            inds = Nothing
            Access15Manager.ComObjectRelease(tbd)
            tbd = Nothing
            Access15Manager.ComObjectRelease(tbds)
            tbds = Nothing
            Access15Manager.ComObjectRelease(db)
            db = Nothing
        End Try
        Return result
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
            ' The field must be optional and must allow zero-length strings; either setting the
            ' other way fails.
            If (fd.Required) Then
                Return False
            ElseIf Not (fd.AllowZeroLength) Then
                Return False
            ElseIf Not ("True".Equals(GetPropertyValue(fd, "UnicodeCompression"))) Then
                ' This and the next two checks compare text, so the values must render exactly as
                ' "True", "1" and "0". A property that GetPropertyValue returns as Nothing also
                ' fails, because Equals against Nothing is False.
                Return False
            ElseIf Not ("1".Equals(GetPropertyValue(fd, "IMEMode"))) Then
                Return False
            ElseIf Not ("0".Equals(GetPropertyValue(fd, "IMESentenceMode"))) Then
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
