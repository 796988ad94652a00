' Checks that the open Access database holds data in each of the four tables listed in
' MeanTableNameList. VerifyInner walks the list in order and returns False at the first table
' whose RecordCount is zero or less. SaveInner does nothing, since no object is changed. Each DAO
' object taken from CurrentDb is released in a Finally block, innermost first, so the release also
' runs on the early return.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Access.Dao
Imports Zalrovan.Mos.Core

''' <summary>
''' Verifier1_01_01
''' </summary>
Public Class Verifier1_01_01
    Inherits AbstractAccessVerifier

    ''' <summary>
    ''' 意図された表名一覧を取得します。
    ''' </summary>
    Public Shared MeanTableNameList As List(Of String) = New List(Of String)(New String() {
        "会議室予約",
        "会議室上半期集計",
        "会議室",
        "社員"
        })

    ''' <summary>
    ''' 実データへの保存を行います.
    ''' </summary>
    Protected Overrides Sub SaveInner()

    End Sub

    ''' <summary>
    ''' データ構造の検証を行います.
    ''' </summary>
    ''' <returns>True:検証OK. False:検証NG.</returns>
    Protected Overrides Function VerifyInner() As Boolean
        Dim app As Microsoft.Office.Interop.Access.Application = Me.WorkOfficeManager.Application

        Dim db As Database = Nothing
        Dim tableDefs As TableDefs = Nothing

        Try
            db = app.CurrentDb()
            tableDefs = db.TableDefs

            ' The list order sets the check order. A name absent from TableDefs makes Item throw,
            ' and with no Catch the exception leaves VerifyInner after the Finally blocks run.
            For Each meanTableName As String In MeanTableNameList

                Dim tableDef As TableDef = Nothing

                Try
                    tableDef = tableDefs.Item(meanTableName)

                    If tableDef.RecordCount <= 0 Then
                        Return False
                    End If

                Finally
                    Access15Manager.ComObjectRelease(tableDef)
                    tableDef = Nothing
                End Try

            Next meanTableName

        Finally
            Access15Manager.ComObjectRelease(tableDefs)
            tableDefs = Nothing
            Access15Manager.ComObjectRelease(db)
            db = Nothing
        End Try

        Return True
    End Function
End Class
