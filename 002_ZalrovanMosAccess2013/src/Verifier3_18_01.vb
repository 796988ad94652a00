Imports Zalrovan.Mos.Core

''' <summary>
''' 採点ロジッククラス(クエリに対する'フィールドの追加'非表示フィールドの追加の'値の追加'列選択結果追加
''' </summary>
''' <remarks></remarks>
Public Class Verifier3_18_01

    Inherits AbstractAccessVerifier

    Private Const MeanQueryName As String = "受注リスト"
    Private Const MeanQueryNameReal As String = "受注明細"
    ''' <summary>
    ''' Compared as a substring of the query's SQL text, so spacing, brackets and case must match
    ''' exactly; an expression written as [数量]*[単価] does not match.
    ''' </summary>
    Private Const ExpectedValue As String = "[単価]*[数量] AS 金額"
    Private Const FieldName As String = "金額"

    ''' <summary>
    ''' Resolves the query name the same way VerifyInner does, so the query saved is the one that
    ''' gets checked.
    ''' </summary>
    Protected Overrides Sub SaveInner()

        Dim qn = MeanQueryName
        If Me.Mode = TestMode.Real AndAlso Not WorkOfficeManager.IsExistsQuery(qn) Then
            qn = MeanQueryNameReal
        End If
        WorkOfficeManager.DoCmdSave(Microsoft.Office.Interop.Access.AcObjectType.acQuery, qn)
    End Sub

    ''' <summary>
    ''' Passes when the resolved query's SQL contains ExpectedValue and its last column is named
    ''' FieldName. A query whose name or SQL does not match is skipped and the scan goes on.
    ''' </summary>
    Protected Overrides Function VerifyInner() As Boolean
        Dim qn = MeanQueryName
        If Me.Mode = TestMode.Real AndAlso Not WorkOfficeManager.IsExistsQuery(qn) Then
            qn = MeanQueryNameReal
        End If

        If Not WorkOfficeManager.IsExistsQuery(qn) Then
            Return False
        End If

        Dim app = WorkOfficeManager.Application
        Dim db As Microsoft.Office.Interop.Access.Dao.Database = Nothing
        Dim qdfs As Microsoft.Office.Interop.Access.Dao.QueryDefs = Nothing
        Try
            db = app.CurrentDb()
            qdfs = db.QueryDefs

            Dim l_vIsExists = False
            For i = 0 To qdfs.Count - 1
                Dim qdf As Microsoft.Office.Interop.Access.Dao.QueryDef = Nothing
                Dim props As Microsoft.Office.Interop.Access.Dao.Properties = Nothing
                Dim prop As Microsoft.Office.Interop.Access.Dao.Property = Nothing
                Try
                    qdf = qdfs(i)
                    '指定名のクエリ存在する場合以外
                    If Not qn.Equals(qdf.Name) Then Continue For

                    ' The SQL text must contain ExpectedValue before the columns are examined.
                    props = qdf.Properties
                    ' Reads the saved SQL through the DAO property collection; props and prop are
                    ' released in the outer Finally even when the query is skipped.
                    prop = props("SQL")

                    Dim s As String = prop.Value
                    '指定名のSQL文が値と同値に含む場合以外
                    If Not s.Contains(ExpectedValue) Then Continue For

                    Dim fields As Microsoft.Office.Interop.Access.Dao.Fields = Nothing
                    Dim field As Microsoft.Office.Interop.Access.Dao.Field = Nothing
                    Try
                        fields = qdf.Fields

                        Dim count = 0
                        ' startAt keeps the index of the last column named FieldName and stays 0
                        ' when none matches.
                        Dim startAt = 0
                        Dim l_vIsExists2 = False
                        ' If FieldName appears more than once, each later index overwrites
                        ' startAt, so only the last occurrence is checked for position.
                        For ii = 0 To fields.Count - 1
                            Access15Manager.ComObjectRelease(field)
                            field = fields(ii)
                            count = count + 1
                            If Not FieldName.Equals(field.Name) Then
                                Continue For
                            End If
                            startAt = ii
                            l_vIsExists2 = True
                        Next

                        ' The added field must be the last column. With 6 fields, FieldName at
                        ' index 5 passes and index 3 returns False at once. With no match this
                        ' also returns False unless there is exactly one field. An empty Fields
                        ' gives -1 and fails.
                        If Not startAt = fields.Count - 1 Then
                            ' Returning here still runs the Finally blocks that release field,
                            ' fields and qdf.
                            Return False
                        End If

                        ' Requires at least one column named FieldName, which rejects the
                        ' one-field case where startAt stays 0 without a match.
                        If l_vIsExists2 Then
                            ' Example: SQL containing ExpectedValue with six columns ending in 金額
                            ' gives startAt 5, count 6 and Fields.Count 6, so the method returns
                            ' True.
                            If count = fields.Count Then
                                l_vIsExists = True
                                Exit For
                            End If
                        End If
                    Finally
                        Access15Manager.ComObjectRelease(field)
                        field = Nothing
                        Access15Manager.ComObjectRelease(fields)
                        fields = Nothing
                    End Try
                Finally
                    ' Releases prop before props and props before qdf, so each inner object goes
                    ' before the one that holds it.
                    Access15Manager.ComObjectRelease(prop)
                    prop = Nothing
                    Access15Manager.ComObjectRelease(props)
                    props = Nothing
                    Access15Manager.ComObjectRelease(qdf)
                    qdf = Nothing
                End Try
            Next

            ' False when no query with the resolved name passed; an early Return False for a
            ' misplaced column ends the search without checking the remaining QueryDefs.
            Return l_vIsExists
        Finally
            Access15Manager.ComObjectRelease(qdfs)
            qdfs = Nothing
            Access15Manager.ComObjectRelease(db)
            db = Nothing
        End Try
    End Function
End Class
