' Grades a multi-table query by reading its stored SQL text through DAO. SaveInner and VerifyInner
' resolve the query name the same way: the primary name, or the alternate name in Real mode when
' the primary is absent. SaveInner saves that query through DoCmdSave. VerifyInner passes only
' when the SQL contains the expected ORDER BY clause and contains no WHERE.
Imports Zalrovan.Mos.Core

''' <summary>
''' 採点ロジッククラス(('複数テーブル参照クエリ作成'クエリに対する'フィールドの追加'非表示フィールドの追加の'値の追加がない例
''' </summary>
''' <remarks></remarks>
Public Class Verifier3_17_01

    Inherits AbstractAccessVerifier

    Private Const MeanQueryName As String = "受注リスト"
    Private Const MeanQueryNameReal As String = "受注明細"
    Private Const ExpectedValue As String = "ORDER BY 受注.受注日"

    Protected Overrides Sub SaveInner()
        Dim qn = MeanQueryName
        ' The fallback applies only in Real mode and only when the primary query is missing; in
        ' every other mode the primary name is used.
        If Me.Mode = TestMode.Real AndAlso Not WorkOfficeManager.IsExistsQuery(qn) Then
            qn = MeanQueryNameReal
        End If
        WorkOfficeManager.DoCmdSave(Microsoft.Office.Interop.Access.AcObjectType.acQuery, qn)
    End Sub

    Protected Overrides Function VerifyInner() As Boolean
        Dim qn = MeanQueryName
        If Me.Mode = TestMode.Real AndAlso Not WorkOfficeManager.IsExistsQuery(qn) Then
            qn = MeanQueryNameReal
        End If

        ' The resolved name is checked again because, in Real mode, neither query may exist.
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
                Try
                    qdf = qdfs(i)
                    '指定名のクエリが存在する場合以外
                    If Not qn.Equals(qdf.Name) Then Continue For

                    Dim props As Microsoft.Office.Interop.Access.Dao.Properties = Nothing
                    Dim prop As Microsoft.Office.Interop.Access.Dao.Property = Nothing
                    Try
                        props = qdf.Properties
                        prop = props("SQL")
                        ' Both checks are ordinal and case-sensitive: "SELECT … FROM 受注 ORDER BY
                        ' 受注.受注日;" passes, while adding "WHERE …" or writing "order by" fails and
                        ' sends the loop to the next QueryDef.
                        Dim s As String = prop.Value
                        'SQL文が値'を含まない場合以外
                        If Not s.Contains(ExpectedValue) Then Continue For
                        ''SQL文が"WHERE"文字を含む場合以外
                        If s.Contains("WHERE") Then Continue For

                        l_vIsExists = True
                        Exit For

                    Finally
                        ' Exit For and Continue For both pass through this Finally, so the
                        ' property objects are released on every path.
                        Access15Manager.ComObjectRelease(prop)
                        prop = Nothing
                        Access15Manager.ComObjectRelease(props)
                        props = Nothing
                    End Try
                Finally
                    Access15Manager.ComObjectRelease(qdf)
                    qdf = Nothing
                End Try
            Next

            ' False when no QueryDef with the resolved name met both SQL conditions.
            Return l_vIsExists
        Finally
            Access15Manager.ComObjectRelease(qdfs)
            qdfs = Nothing
            Access15Manager.ComObjectRelease(db)
            db = Nothing
        End Try
    End Function

End Class
