' Grades a query task by reading the saved query definition through DAO in the working Access
' instance. Both checks first require the query to exist and IsLoadedQuery to return False for it,
' then walk CurrentDb's QueryDefs looking for the exact name. VerifyInner passes when the count
' field found under its alias carries the expected caption, or when the field can only be found
' under the caption name itself. VerifyInnerMistake passes only when GetPropertyValue returns
' empty for each of four field properties. Every DAO COM object is released in a Finally block,
' children before parents, so none outlives the call.
Imports Zalrovan.Mos.Core

''' <summary>
''' 採点ロジッククラス('新規にクエリ作成'クエリに対する'フィールドのプロパティ設定('設定しない'型))
''' </summary>
''' <remarks></remarks>
Public Class Verifier3_15_01

    Inherits AbstractAccessVerifier

    ''' <summary>
    ''' Name of the query to grade; its field is first looked up by the alias in FieldName and then
    ''' by MeanTitle, which also serves as the expected Caption value.
    ''' </summary>
    Private Const QueryName As String = "区分別顧客数"
    Private Const FieldName As String = "顧客IDのカウント"
    Private Const MeanTitle As String = "顧客数"

    Protected Overrides ReadOnly Property IsNeedMistakeCheckAtReal As Boolean
        Get
            Return True
        End Get
    End Property

    Protected Overrides Sub SaveInner()
    End Sub

    Protected Overrides Function VerifyInnerMistake() As Boolean
        ' A missing query, or one for which IsLoadedQuery returns True, fails the check before any
        ' DAO object is obtained.
        If Not WorkOfficeManager.IsExistsQuery(QueryName) Then Return False

        If WorkOfficeManager.IsLoadedQuery(QueryName) Then Return False

        Dim app = WorkOfficeManager.Application
        Dim db As Microsoft.Office.Interop.Access.Dao.Database = Nothing
        Dim qdfs As Microsoft.Office.Interop.Access.Dao.QueryDefs = Nothing
        Try
            db = app.CurrentDb()
            qdfs = db.QueryDefs

            Dim l_vIsExists = False
            ' QueryDefs is walked by index, and names are matched with String.Equals, which is
            ' ordinal and case-sensitive.
            For i = 0 To qdfs.Count - 1
                Dim qdf As Microsoft.Office.Interop.Access.Dao.QueryDef = Nothing
                Try
                    qdf = qdfs(i)
                    'クエリ名は一致する場合チェック
                    If Not QueryName.Equals(qdf.Name) Then Continue For

                    Dim fields As Microsoft.Office.Interop.Access.Dao.Fields = Nothing
                    Dim field As Microsoft.Office.Interop.Access.Dao.Field = Nothing
                    Try
                        fields = qdf.Fields

                        ' If no field has the alias, the indexer throws and the lookup retries
                        ' under the caption name; if that also fails, the exception leaves the
                        ' method after the Finally blocks run.
                        Try
                            field = fields(FieldName)
                        Catch ex As Exception
                            field = fields(MeanTitle)
                        End Try

                        ' Any non-empty value among Description, Format, DecimalPlaces and
                        ' InputMask returns False, and the enclosing Finally blocks still release
                        ' field, fields and the QueryDef.
                        If Not String.IsNullOrEmpty(Me.GetPropertyValue(field, "Description")) Then Return False
                        If Not String.IsNullOrEmpty(Me.GetPropertyValue(field, "Format")) Then Return False
                        If Not String.IsNullOrEmpty(Me.GetPropertyValue(field, "DecimalPlaces")) Then Return False
                        If Not String.IsNullOrEmpty(Me.GetPropertyValue(field, "InputMask")) Then Return False

                        ' The method returns from the first QueryDef with a matching name, so the
                        ' loop never examines a second one.
                        Return True
                    Finally
                        Access15Manager.ComObjectRelease(field)
                        field = Nothing
                        Access15Manager.ComObjectRelease(fields)
                        fields = Nothing
                    End Try
                Finally
                    Access15Manager.ComObjectRelease(qdf)
                    qdf = Nothing
                End Try
            Next

            ' Reached only if no QueryDef carried the name, even though the existence check
            ' passed.
            Return False
        Finally
            ' Parents are released after the objects obtained from them, in reverse order of
            ' acquisition.
            Access15Manager.ComObjectRelease(qdfs)
            qdfs = Nothing
            Access15Manager.ComObjectRelease(db)
            db = Nothing
        End Try
    End Function

    Protected Overrides Function VerifyInner() As Boolean
        If Not WorkOfficeManager.IsExistsQuery(QueryName) Then Return False

        If WorkOfficeManager.IsLoadedQuery(QueryName) Then Return False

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
                    'クエリ名は一致する場合チェック
                    If Not QueryName.Equals(qdf.Name) Then Continue For

                    Dim fields As Microsoft.Office.Interop.Access.Dao.Fields = Nothing
                    Dim field As Microsoft.Office.Interop.Access.Dao.Field = Nothing
                    Try
                        fields = qdf.Fields

                        ' This uses the same alias-then-caption lookup as VerifyInnerMistake, but
                        ' finding the field only under the caption name counts as a pass at once,
                        ' with no Caption check.
                        Try
                            field = fields(FieldName)
                        Catch ex As Exception
                            field = fields(MeanTitle)
                            l_vIsExists = True
                            Exit For
                        End Try

                        Dim props As Microsoft.Office.Interop.Access.Dao.Properties = Nothing
                        Dim prop As Microsoft.Office.Interop.Access.Dao.Property = Nothing
                        Try
                            props = field.Properties
                            ' The Caption property is read by name and its value is assigned to a
                            ' String before the comparison.
                            prop = props("Caption")
                            ' A caption that differs from MeanTitle, such as an empty one, moves
                            ' on to the next QueryDef through Continue For, after the Finally
                            ' blocks release the property, field and QueryDef.
                            Dim s As String = prop.Value
                            'フィールドのタイトルが存在する場合以外
                            If Not MeanTitle.Equals(s) Then Continue For

                            ' Exit For still runs every enclosing Finally, so all COM objects from
                            ' this iteration are released before the result is returned.
                            l_vIsExists = True
                            Exit For
                        Finally
                            Access15Manager.ComObjectRelease(prop)
                            prop = Nothing
                            Access15Manager.ComObjectRelease(props)
                            props = Nothing
                        End Try
                    Finally
                        Access15Manager.ComObjectRelease(field)
                        field = Nothing
                        Access15Manager.ComObjectRelease(fields)
                        fields = Nothing
                    End Try
                Finally
                    Access15Manager.ComObjectRelease(qdf)
                    qdf = Nothing
                End Try
            Next

            ' False when no QueryDef matched or the matching field's caption differed from
            ' MeanTitle.
            Return l_vIsExists
        Finally
            Access15Manager.ComObjectRelease(qdfs)
            qdfs = Nothing
            Access15Manager.ComObjectRelease(db)
            db = Nothing
        End Try
    End Function

End Class
