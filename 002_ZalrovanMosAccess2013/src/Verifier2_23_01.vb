Imports Zalrovan.Mos.Core
Imports Zalrovan.Mos.Core.Access15Manager

Imports Microsoft.Office.Interop

Imports Microsoft.Office.Interop.Access.Dao

''' <summary>
''' Passes when the SQL of the query named QueryName contains ExpectedValue as an exact,
''' case-sensitive substring. Spacing and line breaks must match as well.
''' </summary>
Public Class Verifier2_23_01
    Inherits AbstractAccessVerifier

    ''' <summary>
    ''' Compared with each QueryDef name through String.Equals, which is ordinal, so case and
    ''' character width must match exactly.
    ''' </summary>
    Private Const QueryName As String = "コンピュータ講座抽出"
    ''' <summary>
    ''' The doubled quotes are VB escapes, so the searched text has one double-quote character on
    ''' each side of C.
    ''' </summary>
    Private Const ExpectedValue As String = "(講座.区分コード)=""C"""

    Protected Overrides Sub SaveInner()
        ' Saves the object identified by acQuery and QueryName through the shared manager.
        WorkOfficeManager.DoCmdSave(Access.AcObjectType.acQuery, QueryName)
    End Sub

    Protected Overrides Function VerifyInner() As Boolean
        ' A missing query fails at once, before any DAO object is opened.
        If Not WorkOfficeManager.IsExistsQuery(QueryName) Then
            Return False
        End If

        Dim app As Access.Application = WorkOfficeManager.Application

        ' Declared as Nothing outside the Try so the outer Finally can release whatever was
        ' obtained, even if CurrentDb or QueryDefs throws.
        Dim db As Database = Nothing
        Dim qds As QueryDefs = Nothing
        Try
            db = app.CurrentDb
            qds = db.QueryDefs

            Dim result As Boolean = False
            ' With an empty collection the loop body never runs and result stays False.
            For index As Integer = 0 To qds.Count - 1
                Dim qd As QueryDef = Nothing
                Try
                    ' Every QueryDef fetched here is released in the inner Finally, whether its
                    ' name matches or not.
                    qd = qds(index)

                    If Not QueryName.Equals(qd.Name) Then
                        Continue For
                    End If

                    Dim props As Properties = Nothing
                    Dim sqlProp As [Property] = Nothing
                    Try
                        props = qd.Properties()
                        ' props and sqlProp are both released in the Finally, including when
                        ' Continue For skips the query.
                        sqlProp = props("SQL")
                        ' The query's stored SQL text is read from the Value of the property named
                        ' "SQL".
                        Dim sql As String = sqlProp.Value

                        If Not sql.Contains(ExpectedValue) Then
                            Continue For
                        End If

                        result = True
                        ' Exit For still runs both Finally blocks, so the matching objects are
                        ' released before the Return below.
                        Exit For
                    Finally
                        ComObjectRelease(sqlProp)
                        ComObjectRelease(props)
                    End Try
                Finally
                    ComObjectRelease(qd)
                End Try
            Next

            Return result
        Finally
            ' Released in reverse of the order obtained, the collection before the database.
            ComObjectRelease(qds)
            ComObjectRelease(db)
        End Try
    End Function

End Class
