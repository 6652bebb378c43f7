Imports System.Net
Imports System.Text.RegularExpressions
Imports G = Resources.globalization

''' <summary>
''' 试卷的页面（secure/exam/editpaper/）：新建试卷、我的试卷（查看、编辑、导出 Word、做成练习、删除）、从题库选题、随机抽题，
''' 以及外部程序凭票据取试卷（GetMyPaper.xml/.zip），像用户那样打开、提交、下载。
''' </summary>
<Collection("site database")>
Public Class PapersPagesTests
    ''' <summary>
    ''' This is the folder of the paper pages, and it is prefixed to the relative addresses below.
    ''' </summary>
    Private Const P As String = "secure/exam/editpaper/"
    ''' <summary>
    ''' ASP.NET gives server controls inside the master page's content placeholder this name prefix.
    ''' Posted field names and event targets must include it.
    ''' </summary>
    Private Const F As String = "ctl00$ContentPlaceHolder1$"

    ''' <summary>
    ''' Install.aspx is requested once, before this class's tests, so that the site database is
    ''' ready.
    ''' </summary>
    Shared Sub New()
        Site.NewClient().GetStringAsync("Install.aspx").Wait()
    End Sub

    ''' <summary>教师 id（范围为新科目 subjectId）登录后新建一份试卷，返回其编号。</summary>
    Friend Shared Function NewPaper(ByVal id As String, ByRef subjectId As Long, ByRef teacher As Http.HttpClient) As Long
        ' The subject name and the teacher both carry id, so each caller gets its own fresh
        ' subject and a teacher with role 3 in it.
        subjectId = SubjectsPagesTests.Subject("卷" & id)
        teacher = SubjectsPagesTests.RoleUser(id, 3, subjectId)
        Dim html = Site.Html(Site.PostForm(teacher, P & "creatPaper.aspx?id=" & subjectId, Site.Fields("", "sjbt", "期中" & id, "tj", "新建")))
        ' The page does not return the new id, so it is taken as the largest paperId in the
        ' subject. This works because the subject is fresh and only one paper is created in it.
        Dim paperId = CLng(Site.Sql("SELECT MAX(paperId) FROM paper WHERE subjectId = @p0", subjectId))
        ' Creation is confirmed by the script that opens the new paper in edit mode.
        Assert.Contains("window.open('loadpaper.aspx?paperid=" & paperId & "&edit=1')", html)
        Return paperId
    End Function

    <Fact>
    Public Sub TeacherCreatesViewsExportsAndDeletesAPaper()
        Dim s As Long, teacher As Http.HttpClient = Nothing, id = NewPaper("pa", s, teacher)
        Dim list = teacher.GetStringAsync(P & "paperlist.aspx").Result
        ' In the list's HTML the ampersand of the link is encoded as &amp;.
        Assert.Contains("loadpaper.aspx?paperid=" & id & "&amp;edit=1", list)
        Dim view = teacher.GetStringAsync(P & "loadpaper.aspx?paperid=" & id).Result
        ' Viewing serves the paper XML with a reference to the test stylesheet. Adding edit=1
        ' switches it to the edit stylesheet, which imports the test one.
        Assert.Contains("href=""/paperStyle/3.1/standard/test/paper.xslt""", view)
        Assert.Contains("<title>期中pa</title>", view)
        Assert.Contains("/paperStyle/3.1/standard/edit/paper.xslt", teacher.GetStringAsync(P & "loadpaper.aspx?paperid=" & id & "&edit=1").Result)
        Assert.Contains("<xsl:import href=""../test/paper.xslt""", teacher.GetStringAsync("paperStyle/3.1/standard/edit/paper.xslt").Result)
        ' A new paper has no key file yet, so the key page answers with just the fileNotExists
        ' text.
        Assert.Equal(G.fileNotExists, teacher.GetStringAsync(P & "loadpaperkey.aspx?paperid=" & id).Result)
        ' A GridView postback with argument word$0 exports row 0. The answer must start with PK,
        ' the zip signature that a Word document carries.
        Dim word = Site.PostBack(teacher, P & "paperlist.aspx", list, Site.Fields("", "__EVENTTARGET", F & "GridView1", "__EVENTARGUMENT", "word$0"))
        Assert.Equal("PK", Text.Encoding.ASCII.GetString(word.Content.ReadAsByteArrayAsync().Result, 0, 2))
        ' Delete$0 removes row 0, which is this fresh teacher's only paper. Afterwards the view
        ' page reports that the file is missing.
        Dim after = Site.Html(Site.PostBack(teacher, P & "paperlist.aspx", list, Site.Fields("", "__EVENTTARGET", F & "GridView1", "__EVENTARGUMENT", "Delete$0")))
        Assert.DoesNotContain("paperid=" & id, after)
        Assert.Equal(G.fileNotExists, teacher.GetStringAsync(P & "loadpaper.aspx?paperid=" & id).Result)
    End Sub

    <Fact>
    Public Sub TeacherMakesAPaperIntoAnExercise()
        Dim s As Long, teacher As Http.HttpClient = Nothing, id = NewPaper("ex", s, teacher)
        ' Btn_toEx is posted straight away, with the paper and the target subject in the text
        ' boxes, without loading the list page first.
        Dim html = Site.Html(Site.PostForm(teacher, P & "paperlist.aspx", Site.Fields("", "TB_paperId", id.ToString(), "TB_toSubject", s.ToString(), F & "Btn_toEx", "做成练习")))
        ' The exercise's link is read from the content row of kind 3 in the fresh subject, which
        ' holds exactly that one exercise.
        Dim link = CStr(Site.Sql("SELECT link FROM content WHERE kind = 3 AND subjectId = @p0", s))
        ' The page answers with a script string, so the quotes around the link are escaped with
        ' backslashes.
        Assert.Contains("<a href=\'" & link & "\' target=\'_blank\'>", html)
        ' A client with no logon can open the exercise's paper. TrimStart drops the leading slash
        ' so the link resolves under the base address.
        Assert.Contains("<title>期中ex</title>", Site.NewClient().GetStringAsync(link.TrimStart("/"c)).Result)
        ' 删除练习后，它的试卷不再供下载
        Dim url = "cms/admin/myExercise.aspx"
        ' The link is split on '/': element 0 is empty because of the leading slash, and element 3
        ' is the value posted as select to delete the exercise.
        Site.PostBack(teacher, url, teacher.GetStringAsync(url).Result, Site.Fields("", "select", link.Split("/"c)(3), "ctl00$mainCopy$Btn_Delete", "x"))
        Assert.Equal(HttpStatusCode.NotFound, Site.NewClient().GetAsync(link.TrimStart("/"c)).Result.StatusCode)
    End Sub

    ''' <summary>教师 id 登录所得的票据（WebExamAuth），已为网址编码。</summary>
    Private Shared Function Ticket(ByVal id As String) As String
        Dim jar As New CookieContainer()
        ' A fresh cookie jar keeps this logon apart from the teacher client. The user id is id
        ' plus the run suffix, as RoleUser named it.
        Site.Logon(Site.NewClient(jar), id & SubjectsPagesTests.run, "pw")
        ' The ticket is escaped because it travels in a query string.
        Return Uri.EscapeDataString(jar.GetCookies(New Uri(Site.BaseUrl))("WebExamAuth").Value)
    End Function

    <Fact>
    Public Sub AnOutsideProgramFetchesAPaperWithTheLogonTicket()
        Dim s As Long, teacher As Http.HttpClient = Nothing, id = NewPaper("gt", s, teacher)
        Dim t = Ticket("gt")
        ' This client has no cookies, so only the t parameter identifies the user.
        Dim c = Site.NewClient()
        Assert.Contains("<title>期中gt</title>", c.GetStringAsync("GetMyPaper.xml.aspx?t=" & t & "&paper=" & id).Result)
        Dim zip = c.GetAsync("GetMyPaper.zip.aspx?t=" & t & "&paper=" & id).Result.Content.ReadAsByteArrayAsync().Result
        Assert.Contains("testpaper.xml", New IO.Compression.ZipArchive(New IO.MemoryStream(zip)).Entries.Select(Function(e) e.FullName))
    End Sub

    ''' <summary>科目中 t0…t5 各一道难度 2 的试题，文字与注释含 mark；单选、选择题的答案是 A。</summary>
    Private Shared Sub Questions(ByVal s As Long, ByVal mark As String)
        ' These columns are shared by all six inserts: difficulty 2, owner system, a plain answer,
        ' and the mark as the note. @p1 also fills the next column, which is the question text, or
        ' the first option for t5.
        Const common As String = "subjectId, degree, userId, answerIsPlain, note"
        Site.Sql("INSERT INTO t0 (" & common & ", test, xxA, xxB, sA, sB, sC, sD, sE, sF) VALUES (@p0, 2, 'system', 1, @p1, @p1, '甲', '乙', 1, 0, 0, 0, 0, 0);" &
                 "INSERT INTO t1 (" & common & ", test, xxA, xxB, sA, sB, sC, sD, sOther) VALUES (@p0, 2, 'system', 1, @p1, @p1, '甲', '乙', 1, 0, 0, 0, 0);" &
                 "INSERT INTO t2 (" & common & ", test, testKey) VALUES (@p0, 2, 'system', 1, @p1, @p1, '<key><key for=""0"">甲</key><key for=""1"">乙</key></key>');" &
                 "INSERT INTO t3 (" & common & ", test, scoreYes, scoreNo) VALUES (@p0, 2, 'system', 1, @p1, @p1, 1, 0);" &
                 "INSERT INTO t4 (" & common & ", test, testKey) VALUES (@p0, 2, 'system', 1, @p1, @p1, '答');" &
                 "INSERT INTO t5 (" & common & ", xxA, xxB, sA, sB, sC, sD) VALUES (@p0, 2, 'system', 1, @p1, @p1, '乙', 1, 0, 0, 0)", s, mark)
    End Sub

    ''' <summary>用户 client 对试卷 paperId 的一次修改（savepaper.aspx 的 op 及其值），返回回应。</summary>
    Private Shared Function Edit(ByVal client As Http.HttpClient, ByVal paperId As Long, ByVal ParamArray pairs As String()) As String
        ' The pairs are posted as form fields, and savepaper.aspx answers with plain text: ok, or
        ' a message.
        Return Site.Html(client.PostAsync(P & "savepaper.aspx?paperid=" & paperId, New Http.FormUrlEncodedContent(Site.Fields("", pairs))).Result)
    End Function

    ''' <summary>科目 s 中种类 type（0…5）的题库试题的编号。</summary>
    Private Shared Function BankId(ByVal s As Long, ByVal type As Integer) As String
        ' The table name is built as t plus type, and the newest question of that type in the
        ' subject is returned.
        Return Site.Sql("SELECT MAX(testId) FROM t" & type & " WHERE subjectId = @p0", s).ToString()
    End Function

    <Fact>
    Public Sub TeacherEditsAPaperInTheBrowser()
        Dim s As Long, teacher As Http.HttpClient = Nothing, id = NewPaper("pe", s, teacher)
        Questions(s, "编")
        ' The edit view carries the paper's subjectId attribute.
        Assert.Contains("subjectId=""" & s & """", teacher.GetStringAsync(P & "loadpaper.aspx?paperid=" & id & "&edit=1").Result)
        ' The zip is fetched once before any edit and again at the end, which checks that the
        ' download follows edits made after a first fetch.
        Dim zip = "GetMyPaper.zip.aspx?paper=" & id & "&t=" & Ticket("pe")
        Site.NewClient().GetByteArrayAsync(zip).Wait()
        ' Themes are numbered from 1 in order of creation: the class 0 theme is theme 1 and the
        ' class 2 theme is theme 2.
        Assert.Equal("ok", Edit(teacher, id, "op", "addTheme", "class", "0", "explication", "单选"))
        Assert.Equal("ok", Edit(teacher, id, "op", "addTheme", "class", "2", "explication", "填空"))
        ' Bank questions get test ids in the order added: the class 0 one is test 1 at 5 points,
        ' and the class 2 one is test 2 at 4 points.
        Assert.Equal("ok", Edit(teacher, id, "op", "addTest", "theme", "1", "testid", BankId(s, 0), "score", "5"))
        Assert.Equal("ok", Edit(teacher, id, "op", "addTest", "theme", "2", "testid", BankId(s, 2), "score", "4"))
        ' This adds a random block of 2 questions at 3 points each to theme 1. The empty kp is
        ' stored as kpId -1, as checked below.
        Assert.Equal("ok", Edit(teacher, id, "op", "addRanTest", "theme", "1", "total", "2", "score", "3", "level", "-1", "kp", ""))
        ' The HTML in the theme text is stored escaped, not as markup.
        Assert.Equal("ok", Edit(teacher, id, "op", "text", "theme", "2", "text", "<b>说明</b>"))
        Assert.Equal("ok", Edit(teacher, id, "op", "key", "test", "2", "key", "<key for=""0"">北京</key><key for=""1"">上海</key>"))
        ' Removing test 1 drops its 5 points, so the full score becomes 4 + 2×3 = 10.
        Assert.Equal("ok", Edit(teacher, id, "op", "removeTest", "test", "1"))
        Dim paper = teacher.GetStringAsync(P & "loadpaper.aspx?paperid=" & id).Result
        Assert.Contains("<text id=""1"">&lt;b&gt;说明&lt;/b&gt;</text><test score=""4"" id=""2""", paper)
        Assert.Contains("<ranTest scoreForEach=""3"" level=""-1"" kpId=""-1"" subjectId=""" & s & """ total=""2""", paper)
        Assert.DoesNotContain("<test score=""5""", paper)
        Assert.Contains("<fullScore>10</fullScore>", paper)
        Dim keys = teacher.GetStringAsync(P & "loadpaperkey.aspx?paperid=" & id).Result
        ' Test 2's key has been replaced by the posted one, and removed test 1 leaves neither a
        ' key nor a note behind.
        Assert.Matches("<key [^>]*id=""2""[^>]*><key for=""0"">北京</key><key for=""1"">上海</key></key>", keys)
        Assert.DoesNotContain("id=""1""", keys)
        ' loadpaper.2.aspx serves the notes, and test 2 keeps the mark copied from the bank
        ' question.
        Dim notes = teacher.GetStringAsync(P & "loadpaper.2.aspx?paperid=" & id).Result
        Assert.Contains("<note id=""2"">编</note>", notes)
        Assert.DoesNotContain("id=""1""", notes)
        ' The zip fetched again without cookies holds the edited paper, including the escaped
        ' theme text.
        Dim zipped = New IO.Compression.ZipArchive(New IO.MemoryStream(Site.NewClient().GetByteArrayAsync(zip).Result)).GetEntry("testpaper.xml").Open()
        Assert.Contains("&lt;b&gt;说明&lt;/b&gt;", New IO.StreamReader(zipped).ReadToEnd())
    End Sub

    <Fact>
    Public Sub AnotherUserCannotEditMyPaper()
        Dim s As Long, teacher As Http.HttpClient = Nothing, id = NewPaper("po", s, teacher), other As Http.HttpClient = Nothing
        ' other gets a subject and paper of its own. s is overwritten here but not used again.
        NewPaper("pp", s, other)
        ' An edit by someone other than the author answers with the nopower text and leaves the
        ' paper with no theme.
        Assert.Equal(G.nopower, Edit(other, id, "op", "addTheme", "class", "0", "explication", "单选"))
        Assert.DoesNotContain("<theme", teacher.GetStringAsync(P & "loadpaper.aspx?paperid=" & id).Result)
    End Sub

    <Fact>
    Public Sub ABankQuestionsKeyScoresTheHandedInAnswer()
        ' st is a student's user id, and that student logs on below with password pw.
        Dim s As Long, teacher As Http.HttpClient = Nothing, id = NewPaper("pk", s, teacher), st = ExamsPagesTests.Student("px")
        Questions(s, "考")
        Edit(teacher, id, "op", "addTheme", "class", "0", "explication", "单选")
        Assert.Equal("ok", Edit(teacher, id, "op", "addTest", "theme", "1", "testid", BankId(s, 0), "score", "5"))
        ' An exam of the paper is scheduled over the given window, and the returned value is used
        ' as the exam id.
        Dim e = ExamsPagesTests.Schedule(teacher, id, "pk" & SubjectsPagesTests.run, "2026-01-01", "2099-12-31")
        Site.Sql("INSERT INTO examinee (examId, userId) VALUES (@p0, @p1)", e, st)
        ' The student hands in A for test 1 with op=sm. The bank question has sA set, so all 5
        ' points should be scored.
        Site.LoggedOn(st, "pw").PostAsync("secure/exam/accessexam/distributePaper.aspx?op=sm&ei=" & e & "&ui=" & st,
            New Http.StringContent("<answers><test id=""1"">A</test></answers>", Text.Encoding.UTF8, "text/xml")).Wait()
        ' The stored score is compared as the Decimal 5.
        Assert.Equal(5D, CDec(Site.Sql("SELECT score FROM examinee WHERE examId = @p0 AND userId = @p1", e, st)))
    End Sub

    <Theory>
    <InlineData("paper_lista.aspx")>
    <InlineData("paper_listb.aspx")>
    <InlineData("paper_list.aspx")>
    <InlineData("paper_listd.aspx")>
    <InlineData("paper_liste.aspx")>
    <InlineData("paper_listf.aspx")>
    Public Sub TeacherBrowsesTheBankForAPaper(ByVal page As String)
        ' Each bank list page used to pick questions for a paper must show the question that
        ' Questions added to its table. Filtering on difficulty 5 must then hide it, because every
        ' such question has difficulty 2.
        Dim s = SubjectsPagesTests.Subject("选题"), admin = Site.LoggedOn("system", "system"), url = P & page & "?subjectid=" & s
        Questions(s, "题" & page)
        Dim html = admin.GetStringAsync(url).Result
        Assert.Contains("题" & page, html)
        Assert.DoesNotContain("题" & page, Site.Html(Site.PostBack(admin, url, html, Site.Fields("", "D_dgree", "5", "Btn_ok", "查询"))))
    End Sub

    <Fact>
    Public Sub TeacherCountsTheQuestionsForARandomBlock()
        ' The address asks for type 3 at level -1. Questions adds one question per type, so the
        ' count shown is 1.
        Dim s = SubjectsPagesTests.Subject("抽题"), admin = Site.LoggedOn("system", "system"), url = P & "ranTest.aspx?subjectid=" & s & "&tx=3&sfe=2&level=-1&kp=&total=1"
        Questions(s, "判")
        Dim html = admin.GetStringAsync(url).Result
        Assert.Contains(">1</span>", html)
        Assert.Contains(G.testDesribe3, html)
        ' Choosing difficulty 5 auto-posts DDL_d, and the count drops to 0 because every question
        ' has difficulty 2.
        Assert.Contains(">0</span>", Site.Html(Site.PostBack(admin, url, html, Site.Fields("", "DDL_d", "5", "__EVENTTARGET", "DDL_d"))))
        ' 网址给出的难度在第一次打开时就用于计数
        Assert.Contains("id=""L_testTotal"">0</span>", admin.GetStringAsync(url.Replace("level=-1", "level=5")).Result)
    End Sub
End Class
