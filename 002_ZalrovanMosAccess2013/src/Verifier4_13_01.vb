' Checks that field コースID of the 予約 table has the input mask "00", and through VerifyInnerMistake
' that its size is 2 and its other settings are empty. VerifyInner fails while the table is open
' and turns any DAO error in the field lookup into False. VerifyInnerMistake has no Catch, so its
' errors reach the caller. Both methods release their COM objects from innermost to outermost in a
' Finally block.
Imports Microsoft.Office.Interop
Imports Zalrovan.Mos.Core

Public Class Verifier4_13_01
    Inherits AbstractAccessVerifier

    Private Const TableName As String = "予約"
    Private Const FieldName As String = "コースID"
    Private Const MeanFormat As String = "00"

    ''' <summary>
    ''' Returns True, pairing with the VerifyInnerMistake override below.
    ''' </summary>
    Protected Overrides ReadOnly Property IsNeedMistakeCheckAtReal As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Left empty, so no save is issued before verifying.
    ''' </summary>
    Protected Overrides Sub SaveInner()

    End Sub

    Protected Overrides Function VerifyInner() As Boolean
        ' 開かれている場合は進めない
        If Me.WorkOfficeManager.IsLoadedTable(TableName) Then
            Return False
        End If

        Dim app As Access.Application = Me.WorkOfficeManager.Application

        Dim db As Access.Dao.Database = Nothing
        Dim tableDefs As Access.Dao.TableDefs = Nothing
        Dim table As Access.Dao.TableDef = Nothing
        Dim fields As Access.Dao.Fields = Nothing

        Dim field1 As Access.Dao.Field = Nothing
        Dim properties As Access.Dao.Properties = Nothing
        Dim prop As Access.Dao.Property = Nothing

        Try
            db = app.CurrentDb()
            tableDefs = db.TableDefs

            If Not Me.WorkOfficeManager.IsExistsTable(TableName) Then
                Return False
            End If

            table = tableDefs.Item(TableName)
            fields = table.Fields

            Try
                ' Fields.Item throws when no field has this name, and the Catch below turns that
                ' into False.
                field1 = fields.Item(FieldName)

                If Not Me.FieldName.Equals(field1.Name) Then
                    Return False
                End If

                properties = field1.Properties
                ' Properties.Item also throws when no input mask was ever set, which again yields
                ' False through the Catch.
                prop = properties.Item("InputMask")

                ' prop.Value is passed as an Object, so String.Equals matches only a String
                ' holding exactly "00"; masks such as "99" or "00;0" fail.
                If Not Me.MeanFormat.Equals(prop.Value) Then
                    Return False
                End If

            Catch ex As Exception
                Return False

            End Try

            ' Returning here still runs the Finally, so every object is released on success too.
            Return True

        Finally
            Access15Manager.ComObjectRelease(prop)
            prop = Nothing

            Access15Manager.ComObjectRelease(properties)
            properties = Nothing

            Access15Manager.ComObjectRelease(field1)
            field1 = Nothing

            Access15Manager.ComObjectRelease(fields)
            fields = Nothing

            Access15Manager.ComObjectRelease(table)
            table = Nothing

            Access15Manager.ComObjectRelease(tableDefs)
            tableDefs = Nothing

            Access15Manager.ComObjectRelease(db)
            db = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Any failing check returns False at once. A missing table or field makes Item throw, and this
    ''' method does not catch that.
    ''' </summary>
    Protected Overrides Function VerifyInnerMistake() As Boolean
        Dim app As Access.Application = Me.WorkOfficeManager.Application

        Dim db As Access.Dao.Database = Nothing
        Dim tableDefs As Access.Dao.TableDefs = Nothing
        Dim table As Access.Dao.TableDef = Nothing
        Dim fields As Access.Dao.Fields = Nothing
        Dim field1 As Access.Dao.Field = Nothing
        Dim index1 As Access.Dao.Index = Nothing

        Try
            db = app.CurrentDb()
            tableDefs = db.TableDefs

            ' TableDefs.Item raises an error for an unknown name rather than returning Nothing, so
            ' reaching the next check normally means a table was found.
            table = tableDefs.Item(TableName)

            If table Is Nothing Then
                Return False
            End If

            fields = table.Fields
            field1 = fields.Item(FieldName)

            ' サイズ: 2
            If Not field1.Size = 2 Then
                Return False
            End If

            ' 書式指定: ""
            If Not String.IsNullOrEmpty(Me.GetPropertyValue(field1, "Format")) Then
                Return False
            End If

            ' キャプション: ""
            If Not String.IsNullOrEmpty(Me.GetPropertyValue(field1, "Caption")) Then
                Return False
            End If

            ' 規定値: ""
            If Not String.IsNullOrEmpty(field1.DefaultValue) Then
                Return False
            End If

            ' 入力規則: ""
            If Not String.IsNullOrEmpty(field1.ValidationRule) Then
                Return False
            End If

            ' エラーメッセージ: ""
            If Not String.IsNullOrEmpty(field1.ValidationText) Then
                Return False
            End If

        Finally
            Access15Manager.ComObjectRelease(index1)
            index1 = Nothing

            Access15Manager.ComObjectRelease(field1)
            field1 = Nothing

            Access15Manager.ComObjectRelease(fields)
            fields = Nothing

            Access15Manager.ComObjectRelease(table)
            table = Nothing

            Access15Manager.ComObjectRelease(tableDefs)
            tableDefs = Nothing

            Access15Manager.ComObjectRelease(db)
            db = Nothing
        End Try

        Return True
    End Function
End Class
