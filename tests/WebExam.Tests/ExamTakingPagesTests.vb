Imports System.Net
Imports System.Net.Http
Imports G = Resources.globalization
Imports System.Text.RegularExpressions

''' <summary>
''' 考生参加考试：我的考试（exam/enterexam.aspx）进入考试，考试页所用的 secure/exam/accessexam/ 各页（领试卷、保存、恢复答案、倒计时、上传文件、交卷），像考试页那样请求。
''' </summary>
<Collection("site database")>
Public Class ExamTakingPagesTests
    ''' <summary>
    ''' This is the path prefix of the pages the exam window calls.
    ''' </summary>
    Private Const A As String = "secure/exam/accessexam/"

    <Fact>
    Public Sub StudentEntersAnExamAnswersUploadsAndHandsIn()
        ' NewExam fills teacher with the logged-in teacher who owns the exam.
        Dim teacher As HttpClient = Nothing, e = ExamsPagesTests.NewExam("tk", "2026-01-01", "2099-12-31", teacher), st = ExamsPagesTests.Student("ts")
        ' 试卷：一道 5 分的单选题，答案 a；一道 3 分的选择题，答案 b
        ExamsPagesTests.SetPaper(e, "<theme id=""1"" class=""0"" explication=""单选题""><test id=""1"" score=""5""><text>1+1=?</text><choice key=""a"">2</choice><choice key=""b"">3</choice></test></theme>" &
                                 "<theme id=""2"" class=""5"" explication=""选择题""><test id=""2"" score=""3""><choice key=""a"">甲</choice><choice key=""b"">乙</choice></test></theme>", "<key id=""1"">a</key><key id=""2"">b</key>")
        ' A second examinee of the same exam lets the test check that one student cannot save
        ' answers under another student's id.
        Dim other = ExamsPagesTests.Student("to")
        Site.Sql("INSERT INTO examinee (examId, userId) VALUES (@p0, @p1), (@p0, @p2)", e, st, other)
        Dim student = Site.LoggedOn(st, "pw"), list = student.GetStringAsync("exam/enterexam.aspx").Result
        ' The name of the "enter exam" button is read from the page so it can be posted as the
        ' pressed button.
        Dim button = Regex.Match(list, "name=""([^""]*)"" value=""进入考试""").Groups(1).Value
        Assert.EndsWith("rule.htm?ei=" & e & "&ui=" & st, Site.PostBack(student, "exam/enterexam.aspx", list, Site.Fields("", button, "进入考试")).Headers.Location.OriginalString)
        ' The answers are uppercase while the keys are lowercase. The final score of 8 (5 + 3)
        ' shows they still match.
        Dim qs = "ei=" & e & "&ui=" & st, answer = "<answers><test id=""1"">A</test><test id=""2"">B</test></answers>"
        Assert.Contains("../secure/exam/accessexam/exam.htm", student.GetStringAsync("exam/rule.htm?" & qs).Result)
        Assert.Contains("distributePaper.aspx?op=", student.GetStringAsync(A & "exam.htm?" & qs).Result)
        Assert.Contains("<test id=""1"" score=""5"">", student.GetStringAsync(A & "paper.aspx?ei=" & e).Result)
        ' op=sv saves the answers, and the reply echoes them back.
        Assert.Equal(answer, Site.Html(student.PostAsync(A & "distributePaper.aspx?op=sv&" & qs, New StringContent(answer, Text.Encoding.UTF8, "text/xml")).Result))
        ' The saved answers are restored verbatim.
        Assert.Equal(answer, student.GetStringAsync(A & "loadexamineekey.aspx?" & qs).Result)
        ' 用另一考生的编号保存的答案不算数
        Dim foreign = student.PostAsync(A & "distributePaper.aspx?op=sv&ei=" & e & "&ui=" & other, New StringContent(answer, Text.Encoding.UTF8, "text/xml")).Result
        ' The refusal text arrives URL-encoded in the reason phrase.
        Assert.Equal(G.dataerror, WebUtility.UrlDecode(foreign.ReasonPhrase))
        ' The other examinee's answers column stays NULL.
        Assert.IsType(Of DBNull)(Site.Sql("SELECT answers FROM examinee WHERE examId = @p0 AND userId = @p1", e, other))
        ' The countdown page must not report an end time of 0.
        Assert.DoesNotContain("<EndTime>0</EndTime>", student.GetStringAsync(A & "countDown.aspx?" & qs).Result)
        Dim up = Site.PostForm(student, A & "uploadfile.aspx?exam=" & e & "&test=1", Site.Fields("", "Btn_OK", "上传"), New Site.Upload With {.field = "Fpath", .name = "a.txt", .data = {65}})
        Assert.Contains("opener.uploadStatu('1',2,'a.txt')", Site.Html(up))
        up = Site.PostForm(student, A & "uploadfile.aspx?exam=" & e & "&test=1", Site.Fields("", "Btn_OK", "上传"), New Site.Upload With {.field = "Fpath", .name = "it's.txt", .data = {65}})
        Assert.Contains("opener.uploadStatu('1',2,'it\u0027s.txt')", Site.Html(up))
        Site.Sql("UPDATE exam SET displayScore = 2 WHERE examId = @p0", e)
        ' op=sm hands the paper in. The reply sets the top window's location to the message page.
        Dim handed = Site.Html(student.PostAsync(A & "distributePaper.aspx?op=sm&" & qs, New StringContent(answer, Text.Encoding.UTF8, "text/xml")).Result)
        Assert.Contains("top.location.href='../../../msg.htm?m=", handed)
        Dim msgUrl = Text.RegularExpressions.Regex.Match(handed, "msg\.htm\?m=[^']*").Value
        Assert.Equal(HttpStatusCode.OK, student.GetAsync(msgUrl).Result.StatusCode)
        ' Both answers are right, so the score is 5 + 3 = 8.
        Assert.Equal(8D, CDec(Site.Sql("SELECT score FROM examinee WHERE examId = @p0 AND userId = @p1", e, st)))
        Dim again = Site.LoggedOn(st, "pw")
        ' A second hand-in from a new session answers with handPaperOk in the reason phrase and no
        ' redirect script.
        Dim twice = again.PostAsync(A & "distributePaper.aspx?op=sm&" & qs, New StringContent("<answers />", Text.Encoding.UTF8, "text/xml")).Result
        Assert.Equal(G.handPaperOk, WebUtility.UrlDecode(twice.ReasonPhrase))
        Assert.DoesNotContain("top.location", Site.Html(twice))
        Assert.Contains(G.examState0, again.GetStringAsync("exam/myscore.aspx").Result)
        ' Called with ei set to the student and ek to the exam, getPublicKey returns the answers
        ' that were handed in.
        Assert.Equal(answer, again.GetStringAsync("exam/getPublicKey.aspx?ei=" & st & "&ek=" & e).Result)
    End Sub

    <Fact>
    Public Sub StudentsOfARandomExamGetTheirOwnDrawnQuestionsAndEnterOnce()
        ' NewExam also returns the exam's paper through paperId, so a second exam can be scheduled
        ' on the same paper.
        Dim teacher As HttpClient = Nothing, paperId As Long, e = ExamsPagesTests.NewExam("tw", "2026-01-01", "2099-12-31", teacher, paperId)
        Dim s = Site.Sql("SELECT subjectId FROM paper WHERE paperId = @p0", paperId)
        ' 题库：三道单选题，“对”在不同的选项；试卷：一个从中抽 2 道、每道 5 分的随机抽题块
        For Each q In {"'对', '错', '错', 1, 0, 0", "'错', '对', '错', 0, 1, 0", "'错', '错', '对', 0, 0, 1"}
            ' Each bank question has three options. 对 is in a different position in each, and the
            ' matching sA/sB/sC flag is set to 1.
            Site.Sql("INSERT INTO t0 (subjectId, degree, userId, answerIsPlain, test, xxA, xxB, xxC, sA, sB, sC, sD, sE, sF) VALUES (@p0, 2, 'system', 1, '选对的', " & q & ", 0, 0, 0)", s)
        Next
        ' 随机次序的考试 e 中各考生抽自己的题；默认次序的考试 f 在第一次领卷时抽一次，各考生同样的题
        Dim students = {ExamsPagesTests.Student("tx"), ExamsPagesTests.Student("ty")}, f = ExamsPagesTests.Schedule(teacher, paperId, "tv" & SubjectsPagesTests.run, "2026-01-01", "2099-12-31")
        For Each ex In {e, f}
            ' The paper holds one random block that draws 2 questions at 5 points each, 10 in all.
            ' The key file is empty.
            ExamsPagesTests.SetPaper(ex, "<theme id=""1"" class=""0"" explication=""单选题""><ranTest id=""1"" total=""2"" scoreForEach=""5"" score=""10"" level=""-1"" kpId=""-1"" subjectId=""" & s & """ /></theme>", "")
            ' randOrder is 1 for e and 0 for f. enterLimitation 1 allows a single entry.
            Site.Sql("UPDATE exam SET randOrder = @p1, enterLimitation = 1 WHERE examId = @p0", ex, If(ex = e, 1, 0))
            Dim drawn As New List(Of String)
            For Each st In students
                Site.Sql("INSERT INTO examinee (examId, userId) VALUES (@p0, @p1)", ex, st)
                Dim student = Site.LoggedOn(st, "pw"), paper = XDocument.Parse(student.GetStringAsync(A & "paper.aspx?ei=" & ex).Result)
                Dim second = student.GetAsync(A & "paper.aspx?ei=" & ex).Result
                ' Because entry is limited to once, a second paper request is refused with
                ' enterLimitationOver.
                Assert.Equal(G.enterLimitationOver, WebUtility.UrlDecode(second.ReasonPhrase))
                Dim tests = paper.Descendants("test").ToList()
                Assert.Equal(2, tests.Count)
                ' 每道答“对”所在选项的字母：按抽到的试题的答案给分
                Dim answers = "<answers>" & String.Concat(tests.Select(Function(t) "<test id=""" & t.@id & """>" & t.Elements("choice").First(Function(c) c.Value = "对").@key & "</test>")) & "</answers>"
                drawn.Add(answers)
                student.PostAsync(A & "distributePaper.aspx?op=sm&ei=" & ex & "&ui=" & st, New StringContent(answers, Text.Encoding.UTF8, "text/xml")).Wait()
                Assert.Equal(10D, CDec(Site.Sql("SELECT score FROM examinee WHERE examId = @p0 AND userId = @p1", ex, st)))
            Next
            ' In f both students must have drawn the same questions, so their answer strings
            ' match. In e this is not checked.
            If ex = f Then Assert.Equal(drawn(0), drawn(1))
        Next
    End Sub

    <Fact>
    Public Sub CheckerMarksAHandedInFillInAnswer()
        ' The checker is an ordinary student account with no role.
        Dim teacher As HttpClient = Nothing, e = ExamsPagesTests.NewExam("tc", "2026-01-01", "2099-12-31", teacher), st = ExamsPagesTests.Student("tf"), checker = ExamsPagesTests.Student("tr")
        ' The fill-in question has two blanks, and the key has one entry per blank (for 0 and 1).
        ExamsPagesTests.SetPaper(e, "<theme id=""1"" class=""2"" explication=""填空题""><test id=""7"" score=""4""><text>首都是____，六朝古都是____</text></test></theme>", "<key id=""7""><key for=""0"">北京</key><key for=""1"">南京</key></key>")
        ' The checker joins group 1, and question 7 of class c is assigned to that group.
        Site.Sql("INSERT INTO examinee (examId, userId) VALUES (@p0, @p1); INSERT INTO checker_group VALUES (@p0, @p2, 1); INSERT INTO check_assign VALUES (@p0, 'c', '7', 1)", e, st, checker)
        ' Only the first blank is answered.
        Site.LoggedOn(st, "pw").PostAsync(A & "distributePaper.aspx?op=sm&ei=" & e & "&ui=" & st, New StringContent("<answers><test id=""7"">北京</test></answers>", Text.Encoding.UTF8, "text/xml")).Wait()
        Dim marker = Site.LoggedOn(checker, "pw"), page = marker.GetStringAsync("secure/exam/overArtificial/checkpaper.aspx?id=" & e).Result
        Assert.Contains("<td>" & st & "</td>", page)
        ' 组里也有一道问答题时，tx=e 打开问答题
        Site.Sql("INSERT INTO check_assign VALUES (@p0, 'e', '9', 1); INSERT INTO examinee_key_t4 (examId, examineeId, testId, keyType, answer, content, maxScore) VALUES (@p0, @p1, 9, 4, '因为', '所以', 6)", e, st)
        Assert.Contains("<option selected=""selected"" value=""e"">", marker.GetStringAsync("secure/exam/overArtificial/checkpaper.aspx?id=" & e & "&tx=e").Result)
        ' TB_check pairs the examinee with the mark given. The examinee's total becomes 3.5.
        Site.PostBack(marker, "secure/exam/overArtificial/checkpaper.aspx?id=" & e, page, Site.Fields("", "TB_check", st & "=1&3.5", "Button1", "保存分数"))
        Assert.Equal(3.5D, CDec(Site.Sql("SELECT score FROM examinee WHERE examId = @p0 AND userId = @p1", e, st)))
        ' 我阅过的另一道题（8）的答案不在第 7 题的列表中
        Site.Sql("INSERT INTO examinee_key_t2 (examId, examineeId, testId, keyType, answer, content, maxScore, checker, score) VALUES (@p0, @p1, 8, 2, '上海', '上海', 2, @p2, 1)", e, st, checker)
        ' Spans and whitespace are stripped so the table cells can be matched as one string.
        Dim mine = Regex.Replace(marker.GetStringAsync("secure/exam/overArtificial/check2.aspx?id=" & e & "&test=7").Result, "<span[^>]*>|</span>|\s", "")
        ' The row shows the key with both blanks, the student's answer and the mark, 3.50.
        Assert.Matches("<td>" & st & "</td>.*<td>北京,南京</td>.*<td>北京</td>.*<td>3.50</td>", mine)
        Assert.DoesNotContain("上海", mine)
    End Sub
End Class
