' Grades the display format set on a calculated field of a query by opening that field through
' DAO. The query name is resolved to the primary name, or to the alternate name in Real mode when
' the primary is absent. The query must then exist, and IsLoadedQuery must return False for it.
' The field passes only when its Format equals Currency and GetPropertyValue returns empty for
' Description, InputMask, Caption and TextFormat.
Imports Zalrovan.Mos.Core

''' <summary>
''' 採点ロジッククラス(計算フィールドを追加したクエリに対する追加したフィールドの'外観プロパティで'表示形式'を設定('設定する'表示形式)
''' </summary>
''' <remarks></remarks>
Public Class Verifier3_19_01

    Inherits AbstractAccessVerifier

    Private Const MeanQueryName As String = "受注リスト"
    Private Const MeanQueryNameReal As String = "受注明細"
    Private Const MeanFormat As String = "Currency"

    ''' <summary>
    ''' This is Shared rather than Const, so a single value is common to every instance of the
    ''' class.
    ''' </summary>
    Private Shared FieldName As String = "金額"

    Protected Overrides Sub SaveInner()
    End Sub

    Protected Overrides Function VerifyInner() As Boolean
        Dim qn = MeanQueryName
        If Me.Mode = TestMode.Real AndAlso Not WorkOfficeManager.IsExistsQuery(qn) Then
            qn = MeanQueryNameReal
        End If

        If Not WorkOfficeManager.IsExistsQuery(qn) Then
            Return False
        End If

        If WorkOfficeManager.IsLoadedQuery(qn) Then
            Return False
        End If

        Dim app = WorkOfficeManager.Application
        Dim db As Microsoft.Office.Interop.Access.Dao.Database = Nothing
        Dim qdfs As Microsoft.Office.Interop.Access.Dao.QueryDefs = Nothing
        Dim qdf As Microsoft.Office.Interop.Access.Dao.QueryDef = Nothing
        Dim fields As Microsoft.Office.Interop.Access.Dao.Fields = Nothing
        Try
            db = app.CurrentDb()
            qdfs = db.QueryDefs
            ' The QueryDef is fetched directly by name; an error here is not caught, so it leaves
            ' the method after the outer Finally releases whatever was obtained.
            qdf = qdfs(qn)
            fields = qdf.Fields

            Dim field As Microsoft.Office.Interop.Access.Dao.Field = Nothing
            Dim props As Microsoft.Office.Interop.Access.Dao.Properties = Nothing
            Dim prop As Microsoft.Office.Interop.Access.Dao.Property = Nothing
            ' Any exception in this block, such as no field of that name or no Format property on
            ' it, becomes a False result instead of propagating.
            Try
                field = fields(FieldName)
                props = field.Properties
                prop = props("Format")

                ' prop.Value goes through String.Equals(Object), so a value that is not a String,
                ' including Nothing, fails the match.
                If Not MeanFormat.Equals(prop.Value) Then
                    Return False
                End If

                If Not String.IsNullOrEmpty(Me.GetPropertyValue(field, "Description")) Then Return False
                If Not String.IsNullOrEmpty(Me.GetPropertyValue(field, "InputMask")) Then Return False
                If Not String.IsNullOrEmpty(Me.GetPropertyValue(field, "Caption")) Then Return False
                If Not String.IsNullOrEmpty(Me.GetPropertyValue(field, "TextFormat")) Then Return False
            Catch ex As Exception
                Return False
            Finally
                ' Inner objects are released here first; the outer Finally then frees fields, the
                ' QueryDef, the collection and the database.
                Access15Manager.ComObjectRelease(prop)
                prop = Nothing
                Access15Manager.ComObjectRelease(props)
                props = Nothing
                Access15Manager.ComObjectRelease(field)
                field = Nothing
            End Try
            ' Reached only when the inner block completed without returning False.
            Return True
        Finally
            Access15Manager.ComObjectRelease(fields)
            fields = Nothing
            Access15Manager.ComObjectRelease(qdf)
            qdf = Nothing
            Access15Manager.ComObjectRelease(qdfs)
            qdfs = Nothing
            Access15Manager.ComObjectRelease(db)
            db = Nothing
        End Try
    End Function

End Class
