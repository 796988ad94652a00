''' <summary>
''' 問題文画面を作る便利クラス
''' </summary>
''' <remarks></remarks>
Public Class InstructionUtility

    ''' <summary>
    ''' メニューリスト
    ''' </summary>
    ''' <remarks></remarks>
    Private Const MenuRowFormat As String = "				    <tr><td id=""task{0}"" class=""task""><a href=""#question{0}"" onclick=""changeTab(1); return;"">{1}. {2}</a></td></tr>"

    ''' <summary>
    ''' ファイル名のフォーマット
    ''' </summary>
    ''' <remarks></remarks>
    Private Const HeaderFormat As String = "	                <div class=""filename""><span>{0}</span>&nbsp;<a href=""#"" onclick=""changeTab(2); return false;"">サンプル画像を見る</a></div>"

    ''' <summary>
    ''' Wraps the test's instruction text in a div. The CRLF-to-&lt;br/&gt; replacement is applied
    ''' to the formatted result, so line breaks stored in the content become HTML line breaks.
    ''' </summary>
    Private Const InstructionContentFormat As String = "<div>{0}</div>"

    ''' <summary>
    ''' グループ行フォーマット
    ''' </summary>
    ''' <remarks></remarks>
    Private Const GroupFormat As String = "	                    <tr class=""questiongrouprow"">" & vbCrLf &
                                          "	                        <td colspan=""3"">■{0}</td>" & vbCrLf &
                                          "						</tr>" & vbCrLf

    ''' <summary>
    ''' The group anchor id "group{0}" is the target of the back-link in SampleFormat ("#group{1}"),
    ''' and "#sample{1}" points at the sample image div id. Together they let the reader jump from a
    ''' group heading to its sample image on tab 2 and back to tab 1. {2} is the visible group name.
    ''' </summary>
    Private Const GroupFormatWithImage As String = "	                    <tr class=""questiongrouprow"">" & vbCrLf &
                                                   "							<td colspan=""3""><a id=""group{0}"" href=""#sample{1}"" onclick=""changeTab(2);"">■{2}" &
                                                   "<img width=""16"" height=""16"" src=""data:image/png;base64,iVBORw0KGgoAAAANSUhEUgAAABAAAAAQCAYAAAAf8/9hAAAAAXNSR0IArs4c6QAAAARnQU1BAACxjwv8YQUAAAAJcEhZcwAADsMAAA7DAcdvqGQAAACSSURBVDhPtZNLDoAgDAU5kmfgcOw5oUdgAWGLPtMmKLR8Ekm6wDjTT4oxf56U0pFzDneUXqi5GXbOFWttExCKghEMoSiQyvbev6pQK+DSIIsxntxG3c5Q8G0DMCCex9IMGGYB3UN3iELmQN8Lw7g3Ag3Gz7QLj2wZJsE+DMF25umVVQekWart6/c482Ih6fY4gC9BN2onf5MNdQAAAABJRU5ErkJggg=="" />" &
                                                   "</a></td>" & vbCrLf &
                                                   "						</tr>" & vbCrLf

    ''' <summary>
    ''' 問題行フォーマット(レベル1)
    ''' </summary>
    ''' <remarks></remarks>
    Private Const TaskLevel1Format As String = "                        <tr class=""questionrow"" id=""question{0}"">" & vbCrLf &
                                               "                            <td class=""question nowrap checktext"" rowspan=""{4}"" > " & vbCrLf &
                                               "                                <input type=""checkbox"" id=""checkbox{0}"" onclick=""change_state({0});""/>" & vbCrLf &
                                               "                                <label for=""checkbox{0}"">{5}.</label>" & vbCrLf &
                                               "                            </td>" & vbCrLf &
                                               "                            <td class=""question texts targettext"" rowspan=""{4}"">" & vbCrLf &
                                               "                                <label for=""checkbox{0}"">{2}</label>" & vbCrLf &
                                               "                            </td>" & vbCrLf &
                                               "                            <td class=""questiontask1"">{3}</td>" & vbCrLf &
                                               "                        </tr>" & vbCrLf

    ''' <summary>
    ''' 問題行フォーマット(レベル2)
    ''' </summary>
    ''' <remarks></remarks>
    Private Const TaskLevel2Format As String = "						<tr class=""questionrow"">" & vbCrLf &
                                               "							<td class=""questiontask2"">{0}</td>" & vbCrLf &
                                               "						</tr>" & vbCrLf

    ''' <summary>
    ''' Level 2 and level 3 rows hold a single cell. They fill only the third column, because the
    ''' preceding level 1 row spans its first two cells over every task row of the question.
    ''' Example: a question with three tasks gets rowspan 3, then two single-cell rows.
    ''' </summary>
    Private Const TaskLevel3Format As String = "						<tr class=""questionrow"">" & vbCrLf &
                                               "							<td class=""questiontask3"">{0}</td>" & vbCrLf &
                                               "						</tr>" & vbCrLf

    ''' <summary>
    ''' A spacer row appended after every question's task rows. Its colspan of 3 matches the three
    ''' columns of the task rows. It has no trailing CRLF because AppendLine supplies one.
    ''' </summary>
    Private Const QuestionBreak As String = "                        <tr class=""questionbreak"">" & vbCrLf &
                                            "                            <td colspan=""3"">&nbsp;</td>" & vbCrLf &
                                            "                        </tr>"

    ''' <summary>
    ''' サンプル一覧
    ''' </summary>
    ''' <remarks></remarks>
    Private Const SampleListFormat As String = "		            <div class=""samplelist"">" & vbCrLf &
                                               "                        <table>" & vbCrLf &
                                               "{0}" & vbCrLf &
                                               "                        </table>" & vbCrLf &
                                               "		            </div>" & vbCrLf

    ''' <summary>
    ''' サンプルの行開始
    ''' </summary>
    ''' <remarks></remarks>
    Private Const SampleListTr As String = "                            <tr>" & vbCrLf

    ''' <summary>
    ''' サンプル一覧項目
    ''' </summary>
    ''' <remarks></remarks>
    Private Const SampleListTd As String = "                                <td><a href=""#sample{0}"">{1}</a></td>" & vbCrLf

    ''' <summary>
    ''' サンプルの行終了
    ''' </summary>
    ''' <remarks></remarks>
    Private Const SampleListTrEnd As String = "                            </tr>" & vbCrLf

    ''' <summary>
    ''' サンプルフォーマット
    ''' </summary>
    ''' <remarks></remarks>
    Private Const SampleFormat As String = "	            <div id=""sample{0}"">" & vbCrLf &
                                           "	                <a href=""#group{1}"" onclick=""changeTab(1);"">{2}" &
                                           "<img width=""16"" height=""16"" src=""data:image/png;base64,iVBORw0KGgoAAAANSUhEUgAAABAAAAAQCAYAAAAf8/9hAAAAAXNSR0IArs4c6QAAAARnQU1BAACxjwv8YQUAAAAJcEhZcwAADsMAAA7DAcdvqGQAAACSSURBVDhPtZNLDoAgDAU5kmfgcOw5oUdgAWGLPtMmKLR8Ekm6wDjTT4oxf56U0pFzDneUXqi5GXbOFWttExCKghEMoSiQyvbev6pQK+DSIIsxntxG3c5Q8G0DMCCex9IMGGYB3UN3iELmQN8Lw7g3Ag3Gz7QLj2wZJsE+DMF25umVVQekWart6/c482Ih6fY4gC9BN2onf5MNdQAAAABJRU5ErkJggg=="" />" &
                                           "</a><br/>" & vbCrLf &
                                           "					<img class=""sampleimage"" src=""./ResultImages/Test{3}/{4}"" />" & vbCrLf &
                                           "	            </div>" & vbCrLf

    ''' <summary>
    ''' Same layout as SampleFormat, but the caption is plain text with no link back to a group
    ''' heading. {2} is the test's Sort value, used as the folder part of the image path
    ''' ResultImages/Test{Sort}/{file name}.
    ''' </summary>
    Private Const NoGroupSampleFormat As String = "	            <div id=""sample{0}"">" & vbCrLf &
                                                  "	                {1}<br/>" & vbCrLf &
                                                  "					<img class=""sampleimage"" src=""./ResultImages/Test{2}/{3}"" />" & vbCrLf &
                                                  "	            </div>" & vbCrLf

    ''' <summary>
    ''' ベースになるHTML
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared ReadOnly Property BaseFormat() As String
        Get
            ' The template is read from the assembly resource on every access. It is then used as
            ' the composite format in String.Format with four arguments (menu, header,
            ' instructions, samples), so any literal brace in the template must appear doubled.
            Return AssemblyUtility.GetResourceText(ResourceNames.InstructionBase)
        End Get
    End Property

    ''' <summary>
    ''' 作成するファイルパス
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared ReadOnly Property OutputPath() As String
        Get
            Return FileUtility.GetInstructionsFileInfo().FullName
        End Get
    End Property

    ''' <summary>
    ''' 問題文HTMLを作成
    ''' </summary>
    ''' <param name="dataSource">出力元データ</param>
    ''' <remarks></remarks>
    Public Shared Sub OutputHtmlReal(ByVal dataSource As MosDataSet, ByVal testId As Integer)
        '問題文メニュー部分を作る
        Dim dataTest As MosDataSet.TestRow = dataSource.Test.FindByTestId(testId)

        ' The menu has one row per question in Number order, labelled with the target name of the
        ' task numbered 1. Each question needs such a task; otherwise target is Nothing and
        ' reading TargetName raises NullReferenceException.
        Dim menu As New System.Text.StringBuilder()
        For Each question As MosDataSet.QuestionRow In dataTest.GetQuestionRows.ToList.OrderBy(Function(q) q.Number)
            Dim target As MosDataSet.QuestionTaskRow = _
                question.GetQuestionTaskRows.Where(Function(qt) qt.Number = 1).FirstOrDefault
            ' {0} links to "#question{id}", which is the row id written by TaskLevel1Format for
            ' the same question.
            menu.AppendLine(String.Format(MenuRowFormat, question.QuestionId, question.Number, target.TargetName))
        Next

        '問題文の部分を作る
        Dim header As New System.Text.StringBuilder()
        header.AppendLine(String.Format(HeaderFormat, dataTest.InstructionSubject))
        ' InstructionContentFormat itself contains no CRLF, so the Replace only converts line
        ' breaks inside InstructionContent.
        header.AppendLine(String.Format(InstructionContentFormat, dataTest.InstructionContent).Replace(vbCrLf, "<br/>"))

        Dim instructions As New System.Text.StringBuilder()

        '1課題内のまとまり 例)房の配色
        For Each group As MosDataSet.QuestionGroupRow In dataTest.GetQuestionGroupRows.ToList.OrderBy(Function(qg) qg.Number)
            ' Groups without questions get no heading and no anchor. Their sample images are still
            ' written in the sample section, linked to another group.
            If group.GetQuestionRows.Count = 0 Then
                Continue For
            End If

            ' This finds the first result image tied to the group. IsQuestionGroupIdNull is tested
            ' first because reading a typed DataSet column that holds DBNull throws, and AndAlso
            ' stops before that read.
            Dim sample As MosDataSet.TestResultImageRow = dataTest.GetTestResultImageRows.ToList.Where(Function(tri) Not tri.IsQuestionGroupIdNull AndAlso tri.QuestionGroupId = group.QuestionGroupId).FirstOrDefault
            If sample Is Nothing Then
                instructions.AppendLine(String.Format(GroupFormat, group.Name))
            Else
                instructions.AppendLine(String.Format(GroupFormatWithImage, group.QuestionGroupId, sample.TestResultImageId, group.Name, sample.Name))
            End If

            'イメージの上にある問題
            For Each question As MosDataSet.QuestionRow In group.GetQuestionRows.ToList.OrderBy(Function(q) q.Number)
                ' Tasks are written in Number order. ContentsLevel selects the row shape, and a
                ' task whose level matches none of the three cases produces no output.
                For Each qt As MosDataSet.QuestionTaskRow In question.GetQuestionTaskRows.ToList.OrderBy(Function(q) q.Number)
                    Select Case qt.ContentsLevel
                        Case QuestionTaskLevel.Level1
                            ' {4} is the number of all task rows of the question, used as the
                            ' rowspan. {5} is the question number shown beside the checkbox.
                            ' Example: question 4 with tasks at levels 1, 2, 2 gives rowspan 3 and
                            ' the label "4.".
                            instructions.AppendLine(String.Format(TaskLevel1Format, question.QuestionId, qt.QuestionTaskId, qt.TargetName, qt.Contents, question.GetQuestionTaskRows.Count, question.Number))
                        Case QuestionTaskLevel.Level2
                            instructions.AppendLine(String.Format(TaskLevel2Format, qt.Contents))
                        Case QuestionTaskLevel.Level3
                            instructions.AppendLine(String.Format(TaskLevel3Format, qt.Contents))
                    End Select
                Next
                instructions.AppendLine(QuestionBreak)
            Next
        Next

        'サンプル一覧の部分を作る
        Dim samples As New System.Text.StringBuilder()
        ' samples collects the three-per-row link table, and sampleSheet collects the image divs.
        ' menuSampleGroup remembers the most recent group that has questions, taken while walking
        ' images in Number order. Later images with no group, or with an empty group, link back to
        ' that group's heading, since only such groups have a "group" anchor.
        Dim sampleSheet As New System.Text.StringBuilder()
        Dim menuSampleGroup As MosDataSet.QuestionGroupRow = Nothing
        ' Counts the images already placed in the link table. It drives the opening and closing of
        ' table rows below.
        Dim sampleIndex As Integer = 0
        For Each sample As MosDataSet.TestResultImageRow In dataTest.GetTestResultImageRows.ToList.OrderBy(Function(tri) tri.Number)
            Dim qg As MosDataSet.QuestionGroupRow = sample.QuestionGroupRow

            Dim menuName As String = String.Empty
            If qg Is Nothing Then
                ' The menu label for an image without a group comes from its file name, with the
                ' suffix stripped only for Access.
                menuName = ToGroupName(sample.Name)

                ' Before any group with questions has been seen, or always for Access, an
                ' ungrouped image is shown with a plain caption and no back-link.
                If menuSampleGroup Is Nothing OrElse TestManager.Instance.CourseApplication = CourseApplication.Access Then
                    sampleSheet.AppendLine(String.Format(NoGroupSampleFormat, sample.TestResultImageId, ToGroupName(sample.Name), dataTest.Sort, sample.Name))
                Else
                    'グループに属さないサンプルはグループの中に表示する
                    dataTest = menuSampleGroup.TestRow
                    ' dataTest is reassigned to the group's test before this row is built. All
                    ' later iterations that format with dataTest.Sort use that test.
                    sampleSheet.AppendLine(String.Format(SampleFormat,
                                                         sample.TestResultImageId,
                                                         menuSampleGroup.QuestionGroupId,
                                                        ToGroupName(sample.Name),
                                                        menuSampleGroup.TestRow.Sort,
                                                        sample.Name))
                End If
            Else

                ' From here on dataTest is the image's group's test, so its Sort selects the image
                ' folder for this and the following images.
                dataTest = qg.TestRow
                menuName = qg.Name

                ' An empty group seen before any group with questions gets a plain caption. An
                ' empty group seen after one links back to that earlier group, because empty
                ' groups received no heading anchor in the question section.
                If qg.GetQuestionRows().Count = 0 AndAlso menuSampleGroup Is Nothing Then
                    sampleSheet.AppendLine(String.Format(NoGroupSampleFormat, sample.TestResultImageId, qg.Name, dataTest.Sort, sample.Name))
                ElseIf qg.GetQuestionRows().Count = 0 Then
                    '中身が無いグループの時
                    sampleSheet.AppendLine(String.Format(SampleFormat, sample.TestResultImageId, menuSampleGroup.QuestionGroupId, qg.Name, dataTest.Sort, sample.Name))
                Else
                    ' A group with questions links to its own heading. It then becomes the
                    ' back-link target for the ungrouped or empty-group images that follow.
                    sampleSheet.AppendLine(String.Format(SampleFormat, sample.TestResultImageId, qg.QuestionGroupId, qg.Name, dataTest.Sort, sample.Name))
                    menuSampleGroup = qg
                End If
            End If

            sampleIndex += 1
            ' Rows hold three cells. Index 1 opens a row and index 3 closes it. Example with five
            ' images: rows open at 1 and 4 and close at 3. After the loop, 5 Mod 3 = 2, so the
            ' final check closes the second row. With no images nothing is appended.
            If sampleIndex Mod 3 = 1 Then
                samples.Append(SampleListTr)
            End If
            samples.Append(String.Format(SampleListTd, sample.TestResultImageId, menuName))
            If sampleIndex Mod 3 = 0 Then
                samples.Append(SampleListTrEnd)
            End If
        Next

        If sampleIndex Mod 3 <> 0 Then
            samples.Append(SampleListTrEnd)
        End If

        ' The link table and the image divs are concatenated into the fourth template placeholder,
        ' table first.
        Dim sampleContent As String = String.Format(SampleListFormat, samples.ToString)

        'The byte order mark (BOM) is 0xEF,0xBB,0xBF
        Dim fileContent As String = String.Format(BaseFormat, menu.ToString, header.ToString, instructions.ToString(), sampleContent & sampleSheet.ToString)

        ' Passing False overwrites any existing file. Encoding.UTF8 makes StreamWriter emit the
        ' byte order mark before the text.
        Using writer As New System.IO.StreamWriter(FileUtility.GetInstructionsFileInfo().FullName, False, System.Text.Encoding.UTF8)
            writer.Write(fileContent)
            writer.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Only the Access course changes the name. There every occurrence of "_サンプル.png" is removed,
    ''' so "売上_サンプル.png" becomes "売上". Names without the suffix pass through unchanged.
    ''' </summary>
    Private Shared Function ToGroupName(ByVal name As String) As String
        If TestManager.Instance().CourseApplication <> CourseApplication.Access Then
            Return name
        End If

        Dim groupName As String = name

        groupName = groupName.Replace("_サンプル.png", String.Empty)

        Return groupName
    End Function

    ''' <summary>
    ''' 問題文HTMLを作成
    ''' </summary>
    ''' <param name="dataSource">出力元データ</param>
    ''' <remarks></remarks>
    Public Shared Sub OutputHtmlPractice(ByVal dataSource As MosDataSet, ByVal questions As List(Of MosDataSet.QuestionRow))

        ' The test comes from the first selected question, so the list must not be empty:
        ' FirstOrDefault would return Nothing and reading TestRow would throw. Only this test's
        ' groups and images are walked below.
        Dim dataTest As MosDataSet.TestRow = questions.FirstOrDefault().TestRow

        '問題文メニュー部分を作る
        Dim menu As New System.Text.StringBuilder
        For Each question As MosDataSet.QuestionRow In questions.OrderBy(Function(q) q.Number)
            Dim target As MosDataSet.QuestionTaskRow = _
                question.GetQuestionTaskRows.Where(Function(qt) qt.Number = 1).FirstOrDefault
            ' Unlike the full-test output, the menu lists only the selected questions, still in
            ' Number order and labelled by the target of task number 1.
            menu.AppendLine(String.Format(MenuRowFormat,
                                          question.QuestionId,
                                          question.Number,
                                          target.TargetName))
        Next

        '問題文の部分を作る
        Dim header As New System.Text.StringBuilder
        ' Nothing is ever appended to header here, so the practice page fills the header
        ' placeholder with an empty string.
        Dim instructions As New System.Text.StringBuilder
        Dim showImages As New List(Of MosDataSet.TestResultImageRow)

        '1課題内のまとまり 例)房の配色
        For Each group As MosDataSet.QuestionGroupRow In dataTest.GetQuestionGroupRows.ToList.OrderBy(Function(qg) qg.Number)
            ' As in the full-test output, groups with no questions at all are skipped before
            ' checking the selection.
            If group.GetQuestionRows.Count = 0 Then
                Continue For
            End If

            'この問題群に問題があるときだけ見出しを出す
            Dim hasQuestion As Boolean = False
            ' The group heading is printed only when at least one selected question belongs to
            ' this group. Questions without a group are skipped first, so their QuestionGroupId
            ' column is never read while it holds DBNull.
            For Each q As MosDataSet.QuestionRow In questions
                If q.QuestionGroupRow Is Nothing Then
                    Continue For
                End If

                If q.QuestionGroupId = group.QuestionGroupId Then
                    hasQuestion = True
                    Exit For
                End If
            Next

            If hasQuestion Then
                Dim sample As MosDataSet.TestResultImageRow = dataTest.GetTestResultImageRows.ToList.Where(Function(tri) Not tri.IsQuestionGroupIdNull AndAlso tri.QuestionGroupId = group.QuestionGroupId).FirstOrDefault
                If sample Is Nothing Then
                    instructions.AppendLine(String.Format(GroupFormat, group.Name))
                Else
                    instructions.AppendLine(String.Format(GroupFormatWithImage, group.QuestionGroupId, sample.TestResultImageId, group.Name, sample.Name))

                    If showImages.Contains(sample) = False Then
                        showImages.Add(sample)
                    End If
                End If
            End If

            'イメージの上にある問題
            For Each question As MosDataSet.QuestionRow In group.GetQuestionRows.ToList().Where(Function(q) questions.Contains(q)).OrderBy(Function(q) q.Number)
                ' The preceding query keeps only the selected questions of this group, in Number
                ' order. Their tasks follow the same level rules as the full-test output.
                For Each qt As MosDataSet.QuestionTaskRow In question.GetQuestionTaskRows.ToList.OrderBy(Function(q) q.Number)
                    Dim contents As String = qt.Contents
                    ' Every backslash in task text is shown as the &yen; entity. The full-test
                    ' output leaves task text unchanged.
                    contents = contents.Replace("\", "&yen;")


                    ' The rows are formatted from the escaped contents rather than qt.Contents.
                    ' Rowspan and number still count every task row of the question.
                    Select Case qt.ContentsLevel
                        Case QuestionTaskLevel.Level1
                            instructions.AppendLine(String.Format(TaskLevel1Format, question.QuestionId, qt.QuestionTaskId, qt.TargetName, contents, question.GetQuestionTaskRows.Count, question.Number))
                        Case QuestionTaskLevel.Level2
                            instructions.AppendLine(String.Format(TaskLevel2Format, contents))
                        Case QuestionTaskLevel.Level3
                            instructions.AppendLine(String.Format(TaskLevel3Format, contents))
                    End Select
                Next
                ' Every written question is followed by the spacer row.
                instructions.AppendLine(QuestionBreak)
            Next
        Next


        'サンプル一覧の部分を作る
        Dim sampleSheet As New System.Text.StringBuilder

        ' menuSampleGroup plays the same role as in the full-test output. Here there is no link
        ' table, and all images of the test are written, not only those of the selected questions.
        Dim menuSampleGroup As MosDataSet.QuestionGroupRow = Nothing

        For Each sample As MosDataSet.TestResultImageRow In dataTest.GetTestResultImageRows.ToList.OrderBy(Function(tri) tri.Number)
            Dim qg As MosDataSet.QuestionGroupRow = sample.QuestionGroupRow
            If qg Is Nothing Then
                '基本設定情報にだけ説明がある場合
                If menuSampleGroup Is Nothing Then
                    ' Without a preceding group with questions, the raw file name is the caption.
                    ' ToGroupName is not applied in this output.
                    sampleSheet.AppendLine(String.Format(NoGroupSampleFormat, sample.TestResultImageId, sample.Name, dataTest.Sort, sample.Name))
                Else
                    ' dataTest is switched to the remembered group's test, so later plain-caption
                    ' images use that test's Sort for their folder.
                    dataTest = menuSampleGroup.TestRow

                    'グループに属さないサンプルはグループの中に表示する
                    sampleSheet.AppendLine(String.Format(SampleFormat,
                                                         sample.TestResultImageId,
                                                         menuSampleGroup.QuestionGroupId,
                                                         sample.Name,
                                                         menuSampleGroup.TestRow.Sort,
                                                         sample.Name))
                End If
            Else
                ' The same three-way choice as the full-test output applies. An empty group before
                ' any group with questions gets a plain caption, an empty group after one links
                ' back to it, and a group with questions links to itself and becomes the new
                ' back-link target.
                dataTest = qg.TestRow
                If qg.GetQuestionRows().Count = 0 AndAlso menuSampleGroup Is Nothing Then
                    sampleSheet.AppendLine(String.Format(NoGroupSampleFormat, sample.TestResultImageId, qg.Name, dataTest.Sort, sample.Name))
                ElseIf qg.GetQuestionRows().Count = 0 Then
                    '中身が無いグループの時
                    sampleSheet.AppendLine(String.Format(SampleFormat, sample.TestResultImageId, menuSampleGroup.QuestionGroupId, qg.Name, dataTest.Sort, sample.Name))
                Else
                    sampleSheet.AppendLine(String.Format(SampleFormat, sample.TestResultImageId, qg.QuestionGroupId, qg.Name, dataTest.Sort, sample.Name))
                    menuSampleGroup = qg
                End If
            End If
        Next

        'The byte order mark (BOM) is 0xEF,0xBB,0xBF
        Dim fileContent As String = String.Format(BaseFormat, menu.ToString, header.ToString, instructions.ToString(), sampleSheet.ToString)

        ' This writes to the same instructions file as the full-test output, so whichever of the
        ' two methods runs last determines the file's content.
        Using writer As New System.IO.StreamWriter(FileUtility.GetInstructionsFileInfo().FullName, False, System.Text.Encoding.UTF8)
            writer.Write(fileContent)
            writer.Close()
        End Using
    End Sub

End Class
