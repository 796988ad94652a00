' Checks that tables in the current database hold expected record counts, taken from a
' name-to-count map built on first use. VerifyInner looks up each mapped table in CurrentDb's
' TableDefs and fails at the first count that differs. Each TableDef is released in its own
' Finally before the database objects are released.
Imports Zalrovan.Mos.Core

Public Class Verifier3_01_01
    Inherits AbstractAccessVerifier

    Private _MeanTableNameAndCount As Dictionary(Of String, Integer)
    Private ReadOnly Property MeanTableNameAndCount As Dictionary(Of String, Integer)
        Get
            If _MeanTableNameAndCount Is Nothing Then
                _MeanTableNameAndCount = New Dictionary(Of String, Integer)
                _MeanTableNameAndCount.Add("顧客", 25)
                _MeanTableNameAndCount.Add("受注", 80)
                _MeanTableNameAndCount.Add("商品", 10)
            End If
            Return _MeanTableNameAndCount
        End Get
    End Property

    Protected Overrides Sub SaveInner()

    End Sub

    Protected Overrides Function VerifyInner() As Boolean

        Dim objApplication = WorkOfficeManager.Application

        Dim objDataBase As Microsoft.Office.Interop.Access.Dao.Database = Nothing
        Dim objTableDefs As Microsoft.Office.Interop.Access.Dao.TableDefs = Nothing

        Try
            objDataBase = objApplication.CurrentDb

            objTableDefs = objDataBase.TableDefs

            For Each tableNameAndCount In MeanTableNameAndCount

                Dim objTableDef As Microsoft.Office.Interop.Access.Dao.TableDef = Nothing

                Try
                    objTableDef = objTableDefs.Item(tableNameAndCount.Key)

                    ' RecordCount is compared directly with the expected value. For example, a 受注
                    ' table holding 79 records fails.
                    If tableNameAndCount.Value = objTableDef.RecordCount = False Then
                        ' レコード数が異なる場合、処理を中断
                        Return False
                    End If

                Finally
                    Access15Manager.ComObjectRelease(objTableDef)
                    objTableDef = Nothing
                End Try

            Next tableNameAndCount

        Finally
            Access15Manager.ComObjectRelease(objTableDefs)
            objTableDefs = Nothing
            Access15Manager.ComObjectRelease(objDataBase)
            objDataBase = Nothing
        End Try

        ' Reached only when every mapped table matched. No report is opened here, and SaveInner is
        ' empty.
        Return True

    End Function

End Class
