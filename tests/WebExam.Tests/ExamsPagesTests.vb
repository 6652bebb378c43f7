Imports System.Net.Http
Imports G = Resources.globalization

''' <summary>
''' 考试的页面（secure/exam/manageexam/ 与 secure/exam/examInfo.aspx）：用试卷建考试、改设置、考生名单、已结束的考试、等级、按成绩加考生，像用户那样打开、提交。
''' </summary>
<Collection("site database")>
Public Class ExamsPagesTests
    ''' <summary>
    ''' This prefix is Friend so that ExamTakingPagesTests can build the same page addresses.
    ''' </summary>
    Friend Const P As String = "secure/exam/manageexam/"
    Private Const M As String = "ctl00$mainCopy$"

    ''' <summary>新教师 id 用自己的新试卷 paperId 在 startDay 到 endDay 间建一场考试，返回考试编号。</summary>
    Friend Shared Function NewExam(ByVal id As String, ByVal startDay As String, ByVal endDay As String, ByRef teacher As HttpClient, Optional ByRef paperId As Long = 0) As String
        ' s receives the subject id from NewPaper and is not used further here.
        Dim s As Long
        paperId = PapersPagesTests.NewPaper(id, s, teacher)
        ' The exam id is the teacher id with the run suffix, so repeat runs make distinct exams.
        Return Schedule(teacher, paperId, id & SubjectsPagesTests.run, startDay, endDay)
    End Function

    ''' <summary>teacher 用试卷 paperId 在 startDay 到 endDay 间建一场 60 分钟的考试 examId。</summary>
    Friend Shared Function Schedule(ByVal teacher As HttpClient, ByVal paperId As Long, ByVal examId As String, ByVal startDay As String, ByVal endDay As String) As String
        ' TextBoxkssj is the length of the exam in minutes. On success the page redirects to the
        ' examinee list of the new exam.
        Dim r = Site.PostForm(teacher, P & "newexam.aspx?paperid=" & paperId, Site.Fields(M, "TextBoxid", examId, "TB_start", startDay, "TB_end", endDay, "TextBoxkssj", "60", "Button1", "建立考试"))
        Assert.EndsWith("kslist.aspx?id=" & examId, r.Headers.Location.OriginalString)
        Return examId
    End Function

    ''' <summary>新学生（部门 1，密码 pw，没有角色），返回用户名。</summary>
    Friend Shared Function Student(ByVal id As String) As String
        ' The student is inserted directly: department 1, password 'pw', and no role.
        Site.Sql("INSERT INTO users (userId, password, userName, departId) VALUES (@p0, 'pw', @p0, 1)", id & SubjectsPagesTests.run)
        Return id & SubjectsPagesTests.run
    End Function

    <Fact>
    Public Sub TeacherCreatesAnExamEditsItAndManagesExaminees()
        Dim teacher As HttpClient = Nothing, paperId As Long, e = NewExam("ec", "2026-01-01", "2099-12-31", teacher, paperId), st = Student("es")
        ' A non-numeric length such as "abc" redirects to the time-length error instead of
        ' creating the exam.
        Dim r = Site.PostForm(teacher, P & "newexam.aspx?paperid=" & paperId, Site.Fields(M, "TextBoxid", "ex" & SubjectsPagesTests.run, "TB_start", "2026-01-01", "TB_end", "2099-12-31", "TextBoxkssj", "abc", "Button1", "建立考试"))
        Assert.EndsWith("msg.htm?jm=timelengtherror", r.Headers.Location.OriginalString)
        Dim list = Site.Html(Site.PostForm(teacher, P & "kslist.aspx?id=" & e, Site.Fields("", "addUsersBox", st, M & "btnaddUserFromDepart", "加入")))
        Assert.Contains("value=""" & st & """", list)
        ' The IP range is set for the examinees on the list, and ip2 is stored per examinee row.
        Site.PostBack(teacher, P & "kslist.aspx?id=" & e, list, Site.Fields("", "ip1", "10.0.0.1", "ip2", "10.0.0.9", M & "BtnIp", "设置"))
        Assert.Equal("10.0.0.9", Site.Sql("SELECT ip2 FROM examinee WHERE examId = @p0 AND userId = @p1", e, st))
        ' The delete button is an image input, so the browser posts its click coordinates as .x
        ' and .y fields.
        Site.PostBack(teacher, P & "kslist.aspx?id=" & e, list, Site.Fields("", "select", st, M & "btndel.x", "1", M & "btndel.y", "1"))
        ' COUNT(*) comes back as a Long, which is why the expected value is 0L.
        Assert.Equal(0L, Site.Sql("SELECT COUNT(*) FROM examinee WHERE examId = @p0", e))
        ' A bad length is rejected with the errortimelen text. A valid one, at 90, saves, and
        ' examInfo then shows 90 and a checked webEnter box.
        Assert.Contains(G.errortimelen, Site.Html(Site.PostForm(teacher, P & "editexam.aspx?ei=" & e, Site.Fields("", "TextBoxkssj", "abc", "webEnter", "on", "Button1", "保存"))))
        Assert.Contains("saveSuccess()", Site.Html(Site.PostForm(teacher, P & "editexam.aspx?ei=" & e, Site.Fields("", "TextBoxkssj", "90", "webEnter", "on", "Button1", "保存"))))
        Dim info = teacher.GetStringAsync("secure/exam/examInfo.aspx?ei=" & e).Result
        Assert.Contains("value=""90""", info)
        Assert.Matches("id=""webEnter""[^>]*checked", info)
    End Sub

    <Fact>
    Public Sub TeacherGradesAnEndedExamReusesItsResultsAndDeletesIt()
        Dim teacher As HttpClient = Nothing, paperId As Long, old = NewExam("eo", "2020-01-01", "2020-01-02", teacher, paperId), st = Student("eg")
        ' The examinee of the ended exam scores 75, which is above the filter threshold used
        ' later.
        Site.Sql("INSERT INTO examinee (examId, userId, score) VALUES (@p0, @p1, 75)", old, st)
        Dim ended = teacher.GetStringAsync(P & "endexam.aspx").Result
        ' The ended-exam list is HTML-decoded before checking for the apyj call with the exam id.
        Assert.Contains("apyj('" & old & "')", Net.WebUtility.HtmlDecode(ended))
        ' Two grades are saved: 及格 from 60 and 良好 from 79.5. The decimal minimum is kept as
        ' written.
        Site.PostForm(teacher, P & "grade.aspx?id=" & old, Site.Fields("", "grade1", "及格", "min1", "60", "grade2", "良好", "min2", "79.5", M & "Butn_save", "保存"))
        Dim grades = teacher.GetStringAsync(P & "gradexml.aspx?id=" & old).Result
        Assert.Contains("<grade name=""及格"" min=""60"" />", grades)
        Assert.Contains("<grade name=""良好"" min=""79.5"" />", grades)
        Dim e = Schedule(teacher, paperId, "en" & SubjectsPagesTests.run, "2026-01-01", "2099-12-31")
        ' With a point of 60, the examinee who scored 75 in the old exam is added to e, and the
        ' page closes itself.
        Dim filtered = Site.Html(Site.PostForm(teacher, P & "examinee_filter.aspx?toexam=" & e, Site.Fields("", "RadioName", old, "operator", "1", "point", "60", "Button_ok", "加入")))
        Assert.Contains("self.close()", filtered)
        Assert.Equal(1L, Site.Sql("SELECT COUNT(*) FROM examinee WHERE examId = @p0 AND userId = @p1", e, st))
        ' The delete event targets row 0, so the old exam is expected to be the first row.
        Site.PostBack(teacher, P & "endexam.aspx", ended, Site.Fields("", "__EVENTTARGET", M & "GridView1", "__EVENTARGUMENT", "Delete$0"))
        Assert.Null(Site.Sql("SELECT examId FROM exam WHERE examId = @p0", old))
    End Sub

    <Fact>
    Public Sub TeacherFollowsMarkingListsScoresAndDeletesAnExam()
        ' The exam has already ended, so its marking can be closed.
        Dim teacher As HttpClient = Nothing, e = NewExam("em", "2020-02-01", "2020-02-02", teacher)
        Dim plan = teacher.GetStringAsync(P & "checkplan.aspx?id=" & e).Result
        Assert.Contains("value=""结束阅卷""", plan)
        ' Ending marking sets the exam's endCheckTask flag.
        Site.PostBack(teacher, P & "checkplan.aspx?id=" & e, plan, Site.Fields("", "endcheck", "结束阅卷"))
        Assert.True(CBool(Site.Sql("SELECT endCheckTask FROM exam WHERE examId = @p0", e)))
        ' Querying by end date 2020-03-01 lists this exam, which ended on 2020-02-02.
        Dim byDate = Site.Html(Site.PostForm(teacher, "ExamEndDatePage.aspx", Site.Fields("", "enddatebox", "2020-03-01", "BtnQ", "查询")))
        Assert.Contains("<td>" & e & "</td>", byDate)
        Dim scores = teacher.GetStringAsync("secure/exam/score/admscore.aspx").Result
        Assert.Contains("<td>" & e & "</td>", scores)
        ' The event target is the first control in the first data row of DataGrid2. Posting it
        ' deletes the exam.
        Site.PostBack(teacher, "secure/exam/score/admscore.aspx", scores, Site.Fields("", "__EVENTTARGET", "DataGrid2$ctl02$ctl00", "__EVENTARGUMENT", ""))
        Assert.Null(Site.Sql("SELECT examId FROM exam WHERE examId = @p0", e))
    End Sub

    <Fact>
    Public Sub StudentRegistersForAnOpenExam()
        Dim teacher As HttpClient = Nothing, e = NewExam("ew", "2026-01-01", "2099-12-31", teacher), st = Student("wr")
        ' freeEnter lets a student register without being added by the teacher.
        Site.Sql("UPDATE exam SET freeEnter = 1 WHERE examId = @p0", e)
        Dim pupil = Site.LoggedOn(st, "pw"), list = pupil.GetStringAsync("exam/webenterlist.aspx").Result
        ' The postback target is read from the row that follows the exam id. Singleline lets the
        ' pattern span lines, and &#39; is the encoded quote.
        Dim row = Text.RegularExpressions.Regex.Match(list, ">" & e & "</span>.*?__doPostBack\(&#39;([^&]*)&#39;", Text.RegularExpressions.RegexOptions.Singleline).Groups(1).Value
        ' Registering reports success, and the exam then appears on the student's exam list.
        Assert.Contains(G.success, Site.Html(Site.PostBack(pupil, "exam/webenterlist.aspx", list, Site.Fields("", "__EVENTTARGET", row, "__EVENTARGUMENT", ""))))
        Assert.Contains("<td>" & e & "</td>", pupil.GetStringAsync("exam/enterexam.aspx").Result)
    End Sub

    ''' <summary>把考试 examId 的试卷换成 xml（主体 main 的内容），答案文件为 keys（key 元素）。</summary>
    Friend Shared Sub SetPaper(ByVal examId As String, ByVal main As String, ByVal keys As String)
        ' The exam's files live in data/exam/{examId}. Both the paper and its keys are
        ' overwritten, and fullScore is fixed at 10.
        Dim folder = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "WebExamWeb", "data", "exam", examId)
        IO.File.WriteAllText(IO.Path.Combine(folder, "testpaper.xml"), "<paper><ver>3.2</ver><title>卷</title><fullScore>10</fullScore><main>" & main & "</main></paper>")
        IO.File.WriteAllText(IO.Path.Combine(folder, "testpaper.k.xml"), "<keys><ver>1.0</ver>" & keys & "</keys>")
    End Sub

    <Fact>
    Public Sub TeacherAssignsMarkingToACheckerGroup()
        Dim teacher As HttpClient = Nothing, e = NewExam("ea", "2020-03-01", "2020-03-02", teacher), checker = Student("ek")
        SetPaper(e, "<theme id=""1"" class=""2"" explication=""填空题""><test id=""7"" score=""4""><text>首都是____</text></test></theme>", "<key id=""7"">北京</key>")
        Assert.Contains("keyId=""7""", teacher.GetStringAsync(P & "checkGroupXML.aspx?id=" & e).Result)
        ' keyid_c7 = 2 puts question 7 of class c into group 2, and ul_2 lists that group's
        ' checkers.
        Dim r = Site.PostForm(teacher, P & "apyj.aspx?id=" & e, Site.Fields("", "keyid_c7", "2", "ul_2", checker, "btnconfirm", "确定"))
        Assert.Contains("jm=checkassignsucsess", r.Headers.Location.OriginalString)
        Assert.Contains("<checker>" & checker & "</checker>", teacher.GetStringAsync(P & "groupmem.aspx?id=" & e).Result)
        Assert.Contains("<test class=""c"" keyId=""7"" group=""2"" />", teacher.GetStringAsync(P & "groupassign.aspx?id=" & e).Result)
        ' The checker's assignment page then links to the marking page of this exam.
        Assert.Contains("checkpaper.aspx?id=" & e & """", Site.LoggedOn(checker, "pw").GetStringAsync("secure/assignment.aspx").Result)
    End Sub

    <Fact>
    Public Sub TeacherMarksAnExamineeByHand()
        Dim teacher As HttpClient = Nothing, e = NewExam("hm", "2020-04-01", "2020-04-02", teacher), st = Student("hs")
        SetPaper(e, "<theme id=""1"" class=""4"" explication=""问答题""><test id=""8"" score=""10""><text>为什么？</text></test></theme>", "<key id=""8"">因为</key>")
        ' The examinee starts with an automatic score of 5 and one essay answer worth at most 10.
        Site.Sql("INSERT INTO examinee (examId, userId, autoScore, score) VALUES (@p0, @p1, 5, 5); INSERT INTO examinee_key_t4 (examId, examineeId, testId, keyType, answer, content, maxScore) VALUES (@p0, @p1, 8, 4, '所以', '因为', 10)", e, st)
        Dim url = P & "carescore.aspx?examid=" & e & "&userid=" & st, page = teacher.GetStringAsync(url).Result
        Assert.Matches("为什么？.*因为.*所以", page.Replace(vbLf, ""))
        ' The first GridView row's mark is set to 7. The total becomes 12 (5 automatic + 7), and
        ' the page redirects back to the examinee list.
        Dim r = Site.PostBack(teacher, url, page, Site.Fields("", "ctl00$mainCopy$GridView1$ctl02$TB_score", "7", M & "Btn_save", "保存分数"))
        Assert.EndsWith("kslist.aspx?id=" & e, r.Headers.Location.OriginalString)
        Assert.Equal(12D, CDec(Site.Sql("SELECT score FROM examinee WHERE examId = @p0 AND userId = @p1", e, st)))
    End Sub

    <Fact>
    Public Sub TeacherPrintsTheExamineeList()
        Dim teacher As HttpClient = Nothing, e = NewExam("pr", "2026-01-01", "2099-12-31", teacher), st = Student("ps")
        Site.Sql("INSERT INTO examinee (examId, userId, score) VALUES (@p0, @p1, 80)", e, st)
        ' Line breaks are removed so the regex can match across the table rows of the print page.
        Assert.Matches("期中pr.*<td>" & st & "</td><td>" & st & "</td>.*<td>80.00</td>", teacher.GetStringAsync(P & "print.aspx?examid=" & e).Result.Replace(vbLf, "").Replace(vbCr, ""))
    End Sub

    <Fact>
    Public Sub TeacherAddsAGroupOfTwoAsExaminees()
        Dim teacher As HttpClient = Nothing, e = NewExam("gu", "2026-01-01", "2099-12-31", teacher), a = Student("ga"), b = Student("gb")
        ' The group is created from a comma-and-space list. The page shows the members joined by a
        ' plain comma, and the group id is read from that row.
        Dim groups = Site.Html(Site.PostForm(teacher, "secure/common/mygroup/mygroup.aspx", Site.Fields(M, "TB_users", a & ", " & b, "Btn_add", "建立")))
        Dim id = Text.RegularExpressions.Regex.Match(groups, "<td>(\d+)</td><td>" & a & "," & b & "</td>").Groups(1).Value
        Dim r = Site.PostForm(teacher, P & "kslist.aspx?id=" & e, Site.Fields("", "addusers", id, M & "BtnadduserFromgroup", "加入用户组"))
        ' Adding from a group redirects with an r parameter that points back to the group page.
        Assert.EndsWith("&r=secure/common/mygroup/mygroup.aspx", r.Headers.Location.OriginalString)
        Assert.Equal(2L, Site.Sql("SELECT COUNT(*) FROM examinee WHERE examId = @p0 AND userId IN (@p1, @p2)", e, a, b))
    End Sub

    <Fact>
    Public Sub OnlyTheAdministratorMarksPrintsAndAddsHisOwnGroups()
        ' other is another student, who builds a group containing st.
        Dim teacher As HttpClient = Nothing, e = NewExam("gx", "2026-01-01", "2099-12-31", teacher), st = Student("gs"), other = Site.LoggedOn(Student("go"), "pw")
        Site.PostForm(other, "secure/common/mygroup/mygroup.aspx", Site.Fields(M, "TB_users", st, "Btn_add", "建立"))
        ' The newest group that contains st is the one other just created.
        Dim grp = Site.Sql("SELECT MAX(groupId) FROM user_group WHERE userId = @p0", st).ToString()
        For Each client In {teacher, other}
            Dim r = Site.PostForm(client, P & "kslist.aspx?id=" & e, Site.Fields("", "addusers", grp, M & "BtnadduserFromgroup", "加入用户组"))
            ' The teacher is refused with objnotexist because the group is not his, and other is
            ' refused with nopower because other does not own the exam.
            Assert.Contains("m=" & If(client Is teacher, G.objnotexist, G.nopower), Net.WebUtility.UrlDecode(r.Headers.Location.OriginalString))
        Next
        Assert.Equal(0L, Site.Sql("SELECT COUNT(*) FROM examinee WHERE examId = @p0", e))
        ' A user who does not own the exam cannot open its marking or print pages and is
        ' redirected with nopower.
        Assert.EndsWith("jm=nopower", other.GetAsync(P & "carescore.aspx?examid=" & e & "&userid=" & st).Result.Headers.Location.OriginalString)
        Assert.EndsWith("jm=nopower", other.GetAsync(P & "print.aspx?examid=" & e).Result.Headers.Location.OriginalString)
    End Sub
End Class
