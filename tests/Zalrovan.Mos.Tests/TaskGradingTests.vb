Imports Zalrovan.Mos.Core

''' <summary>
''' One task of each kind graded through its verifier and the Access stand-in, as the program does: the question's
''' database is copied to My Documents, opened, prepared by its startup worker, then graded before and after the
''' learner's edit of the copied file.
''' </summary>
Public Class TaskGradingTests

    ''' <summary>
    ''' Finds the one question with that Sort and number, copies its file to My Documents and opens
    ''' the copy. It runs the question's startup worker if there is one, then applies the edit to
    ''' the copied file as XML. Finally it grades in practice mode through the question's single
    ''' verifier. When edit is Nothing, the untouched copy is graded.
    ''' </summary>
    Friend Shared Function Grade(sort As Integer, number As Integer, edit As Action(Of XElement)) As Boolean
        Using ds = DataSetUtility.GetDataSet()
            Dim q = ds.Question.Single(Function(r) r.TestRow.Sort = sort AndAlso r.Number = number)
            Dim file = FileUtility.CopyToMyDocument(FileUtility.GetQuestionFileInfo(q))
            Dim manager = Access15Manager.Instance
            manager.Open(file.FullName, False)
            Try
                ' The worker runs before the edit, so the edit loads the file as it stands after
                ' preparation.
                Dim worker = AssemblyUtility.GetStartupWorker(String.Format("StartupWorker{0}_{1:00}", sort, number), manager)
                If worker IsNot Nothing Then worker.InitializeStartup()
                If edit IsNot Nothing Then
                    Dim doc = XDocument.Load(file.FullName)
                    edit(doc.Root)
                    doc.Save(file.FullName)
                End If
                Return VerifierFactory.GetVerifiers(q).Values.Single().isSuccess(q, file, TestMode.Practice)
            Finally
                manager.CompleteQuit()
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns the child of that kind whose Name attribute matches. Single throws on no match or on
    ''' several matches, so a misspelt name fails the test instead of editing the wrong element.
    ''' </summary>
    Friend Shared Function Named(root As XElement, kind As String, name As String) As XElement
        Return root.Elements(kind).Single(Function(e) e.@Name = name)
    End Function

    <Fact>
    Public Sub TableTaskGradesTheFieldProperty()
        ' Each task test first grades the untouched copy, which must fail. It then grades the copy
        ' with only the asked-for change, which must pass.
        Assert.False(Grade(1, 5, Nothing))
        Assert.True(Grade(1, 5, Sub(db) Named(Named(db, "Table", "社員"), "Field", "氏名").SetAttributeValue("AllowZeroLength", "False")))
    End Sub

    <Fact>
    Public Sub QueryTaskGradesTheJoin()
        Assert.False(Grade(1, 18, Nothing))
        Assert.True(Grade(1, 18, Sub(db)
                                     Dim sql = Named(db, "Query", "大会議室抽出").Element("SQL")
                                     sql.Value = "SELECT 会議室.会議室NO, 会議室.会議室名, 社員.部署名, 会議室予約.使用日" & vbLf &
                                         "FROM 社員 INNER JOIN (会議室 INNER JOIN 会議室予約 ON 会議室.会議室NO = 会議室予約.会議室NO) ON 社員.社員ID = 会議室予約.社員ID;" & vbLf
                                 End Sub))
    End Sub

    <Fact>
    Public Sub FormTaskGradesTheFooterHeight()
        Assert.False(Grade(1, 26, Nothing))
        ' Only the Section whose Index attribute is "2" gets the new Height.
        Assert.True(Grade(1, 26, Sub(db) Named(db, "Form", "会議室予約画面").Elements("Section").Single(Function(s) s.@Index = "2").SetAttributeValue("Height", "2835")))
    End Sub

    <Fact>
    Public Sub ReportTaskGradesTheTitleLabel()
        Assert.False(Grade(2, 37, Nothing))
        ' ElementAt(1) picks the second Control in the section whose Index is "1".
        Assert.True(Grade(2, 37, Sub(db) Named(db, "Report", "都道府県別リスト").Elements("Section").Single(Function(s) s.@Index = "1").Elements("Control").ElementAt(1).SetAttributeValue("Caption", "都道府県別会員リスト")))
    End Sub

    <Fact>
    Public Sub RelationTaskGradesTheRelationship()
        Assert.False(Grade(1, 2, Nothing))
        Assert.True(Grade(1, 2, Sub(db) db.Add(<Relation Name="会議室会議室上半期集計" Table="会議室" ForeignTable="会議室上半期集計" Attributes="3">
                                                  <Field Name="会議室NO" ForeignName="会議室NO"/>
                                              </Relation>)))
    End Sub

    <Fact>
    Public Sub NewDatabaseTaskGradesTheExclusiveOpen()
        ' Each call writes a minimal "<Database/>" file under that name in the Personal folder,
        ' overwriting any earlier one. It then records an OpenDatabase element for it. Only the
        ' exclusive open ("True") passes.
        Dim switchTo = Function(exclusive As String) Grade(4, 1, Sub(db)
                                                                    File.WriteAllText(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "ツアー管理.accdb"), "<Database/>")
                                                                    db.Add(<OpenDatabase Path="ツアー管理.accdb" Exclusive=<%= exclusive %>/>)
                                                                End Sub)
        Assert.False(switchTo("False"))
        Assert.True(switchTo("True"))
    End Sub
End Class
