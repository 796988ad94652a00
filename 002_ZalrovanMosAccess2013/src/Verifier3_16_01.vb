Imports Zalrovan.Mos.Core

''' <summary>
''' 採点ロジッククラス('複数テーブル参照クエリ作成'クエリに対する'フィールドの追加'列の追加の'追加位置を指定('列名の末尾に追加')'の型)
''' </summary>
''' <remarks></remarks>
Public Class Verifier3_16_01

    Inherits AbstractAccessVerifier

    ''' <summary>
    ''' Default query name that both SaveInner and VerifyInner try first; in Real mode
    ''' MeanQueryNameReal is the fallback.
    ''' </summary>
    Private Const MeanQueryName As String = "受注リスト"
    Private Const MeanQueryNameReal As String = "受注明細"
    ''' <summary>
    ''' The added column's SourceTable must equal this exactly, including case, since String.Equals
    ''' compares ordinally.
    ''' </summary>
    Private Const TableName As String = "受注"
    Private Const FieldName As String = "数量"

    ''' <summary>
    ''' Expected column order. FieldName is accepted only at the index it holds here, index 5, after
    ''' the five fixed columns.
    ''' </summary>
    Private _fieldNamesOrder As List(Of String)
    Private ReadOnly Property FieldNamesOrder As List(Of String)
        Get
            ' Built once on first read and then reused by every later read on this instance.
            If _fieldNamesOrder Is Nothing Then
                _fieldNamesOrder = New List(Of String)()
                _fieldNamesOrder.Add("受注ID")
                _fieldNamesOrder.Add("顧客名")
                _fieldNamesOrder.Add("区分")
                _fieldNamesOrder.Add("商品名")
                _fieldNamesOrder.Add("単価")
                _fieldNamesOrder.Add(FieldName)
            End If
            Return _fieldNamesOrder
        End Get
    End Property

    ''' <summary>
    ''' Resolves the name the same way VerifyInner does, so the query saved is the one checked. In
    ''' Real mode MeanQueryNameReal is used only when MeanQueryName does not exist.
    ''' </summary>
    Protected Overrides Sub SaveInner()
        Dim qn = MeanQueryName
        If Me.Mode = TestMode.Real AndAlso Not WorkOfficeManager.IsExistsQuery(qn) Then
            qn = MeanQueryNameReal
        End If
        WorkOfficeManager.DoCmdSave(Microsoft.Office.Interop.Access.AcObjectType.acQuery, qn)
    End Sub

    ''' <summary>
    ''' Passes when the resolved query exists and its columns follow FieldNamesOrder, with FieldName
    ''' taken from TableName at index 5. Mistake mode demands that every column match the order;
    ''' other modes tolerate one column that does not.
    ''' </summary>
    Protected Overrides Function VerifyInner() As Boolean

        Dim qn = MeanQueryName
        If Me.Mode = TestMode.Real AndAlso Not WorkOfficeManager.IsExistsQuery(qn) Then
            qn = MeanQueryNameReal
        End If

        ' Returns False before any DAO object is opened when neither name resolves to an existing
        ' query.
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
            ' Walks QueryDefs by index and compares names, so each QueryDef fetched, matching or
            ' not, is released in the outer Finally.
            For i = 0 To qdfs.Count - 1
                Dim qdf As Microsoft.Office.Interop.Access.Dao.QueryDef = Nothing
                Try
                    qdf = qdfs(i)
                    '指定名のクエリが存在する場合以外
                    If Not qn.Equals(qdf.Name) Then Continue For

                    Dim fields As Microsoft.Office.Interop.Access.Dao.Fields = Nothing
                    Dim field As Microsoft.Office.Interop.Access.Dao.Field = Nothing
                    Try
                        fields = qdf.Fields

                        Dim count = 0
                        Dim l_vIsExists2 = False
                        ' A field counts only when its source table, name and position all match.
                        For ii = 0 To fields.Count - 1
                            ' Releases the Field from the previous pass before taking the next, so
                            ' only one is held at a time; the last one is released in Finally.
                            Access15Manager.ComObjectRelease(field)
                            field = fields(ii)
                            ' count tallies name matches by position regardless of source table;
                            ' for example 受注ID, 顧客名, 区分, 商品名, 単価, 数量 in that order gives count 6.
                            If ii < FieldNamesOrder.Count AndAlso FieldNamesOrder(ii).Equals(field.Name) Then count = count + 1
                            ' Rejects a same-named column taken from another table.
                            If Not TableName.Equals(field.SourceTable) Then
                                Continue For
                            End If
                            If Not FieldName.Equals(field.Name) Then
                                Continue For
                            End If
                            ' A matching field at index 6 or later is outside the expected
                            ' order and is not counted.
                            If ii >= FieldNamesOrder.Count OrElse Not FieldNamesOrder.Item(ii).Equals(field.Name) Then
                                Continue For
                            End If
                            l_vIsExists2 = True
                        Next
                        ' Example: those six columns plus a seventh give count 6 and Fields.Count
                        ' 7, which passes outside Mistake mode but fails in it; a query with
                        ' exactly the six matching columns passes in every mode.
                        If l_vIsExists2 Then
                            If Me.Mode = TestMode.Mistake Then
                                If count = fields.Count Then
                                    l_vIsExists = True
                                    ' Leaves the QueryDefs loop at the first passing query; the
                                    ' Finally blocks still release field, fields and qdf.
                                    Exit For
                                End If
                            Else
                                If count = fields.Count OrElse count = fields.Count - 1 Then
                                    l_vIsExists = True
                                    Exit For
                                End If
                            End If

                        End If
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

            ' False when no QueryDef with the resolved name met the rules.
            Return l_vIsExists
        Finally
            ' Runs even if a DAO call throws, releasing the collection before the database it came
            ' from.
            Access15Manager.ComObjectRelease(qdfs)
            qdfs = Nothing
            Access15Manager.ComObjectRelease(db)
            db = Nothing
        End Try
    End Function

End Class
