''' <summary>
''' The verifier slips mended in place, each graded through the Access stand-in as in TaskGradingTests: a right answer
''' that used to fail, or a wrong one that used to pass.
''' </summary>
Public Class VerifierSlipTests

    Private Shared Function Grade(sort As Integer, number As Integer, edit As Action(Of XElement)) As Boolean
        Return TaskGradingTests.Grade(sort, number, edit)
    End Function

    Private Shared Function Named(root As XElement, kind As String, name As String) As XElement
        Return TaskGradingTests.Named(root, kind, name)
    End Function

    ''' <summary>The report's section of that index, with the report closed as the learner leaves it.</summary>
    Private Shared Function ClosedSection(db As XElement, report As String, index As Integer) As XElement
        db.Elements("Open").Remove()
        Return Named(db, "Report", report).Elements("Section").Single(Function(s) s.@Index = CStr(index))
    End Function

    <Fact>
    Public Sub Query3_13PassesInPracticeMode()
        Assert.True(Grade(3, 13, Sub(db) db.Add(<Query Name="顧客区分一覧" Type="0">
                                                   <SQL>SELECT 顧客.区分, 顧客.顧客ID FROM 顧客;</SQL>
                                                   <Field Name="区分" SourceTable="顧客" SourceField="区分" Type="10"/>
                                                   <Field Name="顧客ID" SourceTable="顧客" SourceField="顧客ID" Type="4"/>
                                               </Query>)))
    End Sub

    <Fact>
    Public Sub Report2_38PassesTheRightColours()
        ' The 都道府県 label red, and its text box red (right) or blue (wrong).
        Dim colour = Function(textBox As String) New Action(Of XElement)(
            Sub(db)
                Dim header = ClosedSection(db, "都道府県別リスト", 5)
                Named(header, "Control", "都道府県_見出し").SetAttributeValue("ForeColor", "255")
                Named(header, "Control", "都道府県見出し").SetAttributeValue("ForeColor", textBox)
            End Sub)
        Assert.True(Grade(2, 38, colour("255")))
        Assert.False(Grade(2, 38, colour("16711680")))
    End Sub

    <Fact>
    Public Sub Query3_16FailsExtraColumns()
        Dim add = Function(names As String()) New Action(Of XElement)(
            Sub(db)
                For Each n In names
                    Named(db, "Query", "受注リスト").Add(<Field Name=<%= n %> SourceTable="受注" SourceField=<%= n %> Type="4"/>)
                Next
            End Sub)
        Assert.True(Grade(3, 16, add({"数量"})))
        Assert.False(Grade(3, 16, add({"数量", "受注日", "顧客ID"})))
    End Sub

    <Fact>
    Public Sub Form3_32FailsWithoutTheFirstButton()
        Dim button = <Control Type="NavigationButton" Name="NavigationButton3" Caption="商品一覧" NavigationTargetName="商品一覧"/>
        Assert.True(Grade(3, 32, Sub(db) Named(Named(db, "Form", "売上管理ナビ").Elements("Section").ElementAt(1), "Control", "NavigationButton2").AddAfterSelf(button)))
        ' 受注一覧 deleted and 商品一覧 made the form's first control: the missing button's index -1 is just before it.
        Assert.False(Grade(3, 32, Sub(db)
                                      Dim form = Named(db, "Form", "売上管理ナビ")
                                      Named(form.Elements("Section").ElementAt(1), "Control", "NavigationButton2").Remove()
                                      form.Element("Section").AddFirst(button)
                                  End Sub))
    End Sub

    <Fact>
    Public Sub Report4_38FailsWithoutTheBeforeControl()
        ' 出発日 moved right after コース名; in the wrong answer コース名 is a combo box, so no such text box is left.
        Dim move = Function(comboBox As Boolean) New Action(Of XElement)(
            Sub(db)
                Dim detail = ClosedSection(db, "おすすめツアー一覧", 0)
                Named(detail, "Control", "出発日").SetAttributeValue("Left", "4000")
                If comboBox Then Named(detail, "Control", "コース名").SetAttributeValue("Type", "ComboBox")
            End Sub)
        Assert.True(Grade(4, 38, move(False)))
        Assert.False(Grade(4, 38, move(True)))
    End Sub

    <Fact>
    Public Sub Report2_39FailsWithNoDetailTextBox()
        Assert.True(Grade(2, 39, Sub(db)
                                     For Each c In ClosedSection(db, "都道府県別リスト", 0).Elements("Control")
                                         c.SetAttributeValue("BorderStyle", "0")
                                         c.SetAttributeValue("BackStyle", "1")
                                         c.SetAttributeValue("BackColor", "15921906")
                                     Next
                                 End Sub))
        Assert.False(Grade(2, 39, Sub(db) ClosedSection(db, "都道府県別リスト", 0).Elements("Control").Remove()))
    End Sub

    <Fact>
    Public Sub Query4_18FailsAWrongField()
        Dim query = Function(fifth As String) New Action(Of XElement)(
            Sub(db)
                Dim q = <Query Name="ツアー予約リスト" Type="0"><SQL>SELECT 顧客情報.顧客ID FROM 顧客情報;</SQL></Query>
                For Each f In {"顧客情報.顧客ID", "顧客情報.氏名", "顧客情報.フリガナ", "顧客情報.都道府県", fifth, "ツアー.コース名", "ツアー.食事付", "予約.人数"}
                    Dim parts = f.Split("."c)
                    q.Add(<Field Name=<%= parts(1) %> SourceTable=<%= parts(0) %> SourceField=<%= parts(1) %> Type="10"/>)
                Next
                db.Add(q)
            End Sub)
        Assert.True(Grade(4, 18, query("顧客情報.住所")))
        ' Eight fields, one of them not asked for: the seven right ones alone are not enough.
        Assert.False(Grade(4, 18, query("予約.予約ID")))
    End Sub
End Class
