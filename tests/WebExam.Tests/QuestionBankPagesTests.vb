Imports System.Text.RegularExpressions
Imports G = Resources.globalization

''' <summary>
''' 题库的页面：试题列表与编辑页、知识点、题库用户，像用户那样打开、填写、提交（站点由 scripts/start 启动）。
''' 编辑页的脚本保存试题时，把试题写进列表页的隐藏字段再按下 Btn_edit：测试照样提交这些字段。
''' </summary>
<Collection("site database")>
Public Class QuestionBankPagesTests
    ''' <summary>
    ''' This is the name prefix of server controls inside the master page's content placeholder,
    ''' used in posted field names and event targets.
    ''' </summary>
    Private Const F As String = "ctl00$ContentPlaceHolder1$"

    ''' <summary>
    ''' Install.aspx is requested once, before this class's tests, so that the site database is
    ''' ready.
    ''' </summary>
    Shared Sub New()
        Site.NewClient().GetStringAsync("Install.aspx").Wait()
    End Sub

    ''' <summary>科目的新知识点，返回其编号。</summary>
    Private Shared Function KeyPoint(ByVal subjectId As Long, ByVal name As String) As Long
        ' The row goes straight into the table, and LAST_INSERT_ID in the same batch returns the
        ' new id.
        Return CLng(Site.Sql("INSERT INTO keypoint (subjectId, keyPoint) VALUES (@p0, @p1); SELECT LAST_INSERT_ID()", subjectId, name))
    End Function

    ''' <summary>编辑页保存试题 testId（0 为添加）时提交的字段：难度 level、知识点 kp，加上 more（名字与值成对）。</summary>
    Private Shared Function Saved(ByVal testId As Long, ByVal level As Integer, ByVal kp As String, ByVal ParamArray more As String()) As Dictionary(Of String, String)
        ' T_insert is 1 for a new question and 0 for an update of T_testId. The level goes in
        ' T_levle, and only the first knowledge-point box is filled. The type-specific pairs are
        ' added after these fixed fields.
        Return Site.Fields("", {"T_note", "注", "T_score", "1", "T_plain", "1", "T_levle", level.ToString(), "T_kp1", kp, "T_kp2", "", "T_insert", If(testId = 0, "1", "0"),
                                "T_testId", testId.ToString(), "Btn_edit", "保存"}.Concat(more).ToArray())
    End Function

    ''' <summary>
    ''' Each row gives the list page suffix, the editor page, the bank table, a script fragment the
    ''' editor must write for the saved question, and that question's fields as name|value pairs.
    ''' </summary>
    <Theory>
    <InlineData("a", "secure/editpaper/edittest.aspx", "t0", "_test[0]=""问"";_test[1]=""甲"";_test[2]=""乙"";", "T_test|问|T_xxa|甲|T_xxb|乙|T_sa|0|T_sb|1|T_sc|0|T_sd|0|T_se|0|T_sf|0")>
    <InlineData("b", "secure/editmultest.aspx", "t1", "_score[0]=1.0000;_score[1]=0.5000;", "T_test|问|T_xxa|甲|T_xxb|乙|T_ka|AB|T_sa|1|T_kb|A|T_sb|0.5")>
    <InlineData("c", "secure/editfilltest.aspx", "t2", "mode=\""all\"" for=\""1\""><key score=\""2\"">甲<\/key>", "T_test|首都是__|T_score|2|T_k0|北京  @0|T_k1|甲 乙|T_k2|")>
    <InlineData("d", "secure/editJudgetest.aspx", "t3", "_keyArr[0]='1.0000';_keyArr[1]='-1.0000';", "T_test|问|T_SY|1|T_SN|-2")>
    <InlineData("e", "secure/editAnswertest.aspx", "t4", "_test[0]=""问"";_test[1]=""答"";", "T_test|问|T_key|答")>
    <InlineData("f", "editchoicetest.aspx", "t5", "_test[0]=""甲"";_test[1]=""乙"";", "T_xxa|甲|T_xxb|乙|T_sa|0.5|T_sb|0|T_sc|0|T_sd|0")>
    Public Sub ManagerAddsAQuestionAndOpensItInTheEditor(ByVal type As String, ByVal editor As String, ByVal table As String, ByVal script As String, ByVal fields As String)
        Dim s = SubjectsPagesTests.Subject("题库" & type), kp = KeyPoint(s, "点"), admin = Site.LoggedOn("system", "system")
        ' The knowledge point goes in with a trailing comma. The list page answers with a checkbox
        ' for the new question.
        Dim html = Site.Html(Site.PostForm(admin, "secure/storage/list" & type & ".aspx?subjectid=" & s, Saved(0, 2, kp & ",", fields.Split("|"c))))
        ' The subject is fresh, so its largest testId is the question just added.
        Dim id = Site.Sql("SELECT MAX(testId) FROM " & table & " WHERE subjectId = @p0", s)
        Assert.Contains("name=""cb_selected"" value='" & id & "'", html)
        Dim page = admin.GetStringAsync(editor & "?subjectid=" & s & "&testid=" & id).Result
        Assert.Contains(script, page)
        ' The editor writes the question's knowledge-point ids and its degree of 2 into script
        ' variables.
        Assert.Contains("var _kpIdStr=""" & kp & """;var _degree=""2"";", page)
        ' Opened without testid, the editor still writes its frame setup script.
        Assert.Contains("_para[0]=parent.window.frames[1];", admin.GetStringAsync(editor & "?subjectid=" & s).Result)
    End Sub

    <Fact>
    Public Sub ManagerChangesFiltersAndDeletesQuestions()
        Dim s = SubjectsPagesTests.Subject("单选"), kp = KeyPoint(s, "点"), admin = Site.LoggedOn("system", "system"), url = "secure/storage/lista.aspx?subjectid=" & s
        Dim question = {"T_xxa", "甲", "T_xxb", "乙", "T_sa", "1", "T_sb", "0", "T_sc", "0", "T_sd", "0", "T_se", "0", "T_sf", "0"}
        ' Two questions are added: one with degree 2 and the knowledge point, and one with degree
        ' 5 and none, so that each filter below keeps exactly one of them.
        Site.PostForm(admin, url, Saved(0, 2, kp.ToString(), question.Concat({"T_test", "一"}).ToArray()))
        Site.PostForm(admin, url, Saved(0, 5, "", question.Concat({"T_test", "二"}).ToArray()))
        ' Both were added in order to a fresh subject, so the smaller id is the first question.
        Dim first = CLng(Site.Sql("SELECT MIN(testId) FROM t0 WHERE subjectId = @p0", s))
        ' Saving again with T_insert 0 and the first question's id updates it in place, and its
        ' degree becomes 3.
        Dim html = Site.Html(Site.PostForm(admin, url, Saved(first, 3, kp.ToString(), question.Concat({"T_test", "一改"}).ToArray())))
        Assert.Equal(3, CInt(Site.Sql("SELECT degree FROM t0 WHERE testId = @p0", first)))
        ' The filters post back from the page returned by the update.
        Dim byPoint = Site.Html(Site.PostBack(admin, url, html, Site.Fields("", "D_keyPoint", kp.ToString(), "Btn_ok", "查询")))
        Assert.Contains("一改", byPoint)
        Assert.DoesNotContain("二", byPoint)
        Dim byDegree = Site.Html(Site.PostBack(admin, url, html, Site.Fields("", "D_dgree", "5", "Btn_ok", "查询")))
        Assert.DoesNotContain("一改", byDegree)
        Assert.Contains("二", byDegree)
        ' The delete must remove both the question row and its knowledge-point links with testType
        ' 0.
        Site.PostBack(admin, url, html, Site.Fields("", "cb_selected", first.ToString(), "Btn_delete", "删除选中的试题"))
        Assert.Null(Site.Sql("SELECT testId FROM t0 WHERE testId = @p0", first))
        Assert.Null(Site.Sql("SELECT testId FROM test_keypoint WHERE testType = 0 AND testId = @p0", first))
    End Sub

    <Fact>
    Public Sub ManagerOfAnotherSubjectCannotAddQuestions()
        ' other is a role 4 user whose scope is a different subject.
        Dim s = SubjectsPagesTests.Subject("他人"), other = SubjectsPagesTests.RoleUser("qbother", 4, SubjectsPagesTests.Subject("自己"))
        Dim html = Site.Html(Site.PostForm(other, "secure/storage/liste.aspx?subjectid=" & s, Saved(0, 1, "", "T_test", "问", "T_key", "答")))
        Assert.Contains(G.nopower, html)
        Assert.Null(Site.Sql("SELECT testId FROM t4 WHERE subjectId = @p0", s))
    End Sub

    <Fact>
    Public Sub TheBankOpensOnTheChosenSubjectsListAndOnlyForUsersLoggedOn()
        ' The frameset puts the subject id into the list frame's address and picks the list page
        ' from class a.
        Dim html = Site.LoggedOn("system", "system").GetStringAsync("secure/storage/edit.aspx?subjectId=7&class=a").Result
        Assert.Contains("<iframe src=""about:blank"" name=""LeftPane""", html)
        Assert.Contains("<iframe src=""lista.aspx?subjectid=7"" name=""testsPane""", html)
        ' Without a logon, an editor page answers with a 302 redirect.
        Assert.Equal(Net.HttpStatusCode.Found, Site.NewClient().GetAsync("editchoicetest.aspx?subjectid=7").Result.StatusCode)
    End Sub

    <Fact>
    Public Sub ManagerEditsKeyPointsAndBankSettings()
        Dim s = SubjectsPagesTests.Subject("知识点"), admin = Site.LoggedOn("system", "system"), url = "secure/storage/keypoint.aspx?subjectid=" & s
        Dim html = Site.Html(Site.PostForm(admin, url, Site.Fields(F, "TB_new", "力学", "Btn_add", "添加")))
        Assert.Contains("<td>力学</td>", html)
        ' Edit$0 puts row 0 into edit mode. The text box's generated name is then read from the
        ' returned HTML.
        html = Site.Html(Site.PostBack(admin, url, html, Site.Fields("", "__EVENTTARGET", F & "GridView1", "__EVENTARGUMENT", "Edit$0")))
        Dim box = Regex.Match(html, "value=""力学"" name=""([^""]*)""").Groups(1).Value
        ' Update$0, posted with the new value under that name, renames the point.
        html = Site.Html(Site.PostBack(admin, url, html, Site.Fields("", box, "电学", "__EVENTTARGET", F & "GridView1", "__EVENTARGUMENT", "Update$0")))
        Assert.Equal("电学", Site.Sql("SELECT keyPoint FROM keypoint WHERE subjectId = @p0", s))
        ' Checking both boxes and saving sets both testSecure and paperSecure, which one SELECT
        ' tests together.
        html = Site.Html(Site.PostBack(admin, url, html, Site.Fields(F, "CheckBox1", "on", "CheckBox2", "on", "Button1", "保存")))
        Assert.True(CBool(Site.Sql("SELECT testSecure AND paperSecure FROM subject WHERE subjectId = @p0", s)))
        ' Delete$0 removes the subject's only knowledge point.
        Site.PostBack(admin, url, html, Site.Fields("", "__EVENTTARGET", F & "GridView1", "__EVENTARGUMENT", "Delete$0"))
        Assert.Null(Site.Sql("SELECT keyPoint FROM keypoint WHERE subjectId = @p0", s))
    End Sub

    <Fact>
    Public Sub ManagerClosesTheBankToAllButItsUsers()
        Dim s = SubjectsPagesTests.Subject("用户"), manager = SubjectsPagesTests.RoleUser("qbmanager", 4, s), url = "secure/storage/index.aspx?subjectid=" & s
        Dim user = "qbuser" & SubjectsPagesTests.run
        ' qbuser is created with role 0 and subject 0, as an ordinary user to add to the bank.
        SubjectsPagesTests.RoleUser("qbuser", 0, 0)
        ' Posting RB_secure as its own event target closes the bank, which is stored as
        ' testSecure.
        Dim html = Site.Html(Site.PostForm(manager, url, Site.Fields(F, "secure", "RB_secure", "__EVENTTARGET", F & "RB_secure")))
        Assert.True(CBool(Site.Sql("SELECT testSecure FROM subject WHERE subjectId = @p0", s)))
        ' An unknown user is refused with userIsNotExsits. The real user is then listed with a
        ' userInfo_onclick link.
        html = Site.Html(Site.PostBack(manager, url, html, Site.Fields(F, "TB_user", "nobody" & SubjectsPagesTests.run, "__EVENTTARGET", F & "L_add")))
        Assert.Contains(G.userIsNotExsits, html)
        html = Site.Html(Site.PostBack(manager, url, html, Site.Fields(F, "TB_user", user, "__EVENTTARGET", F & "L_add")))
        Assert.Contains("javascript:userInfo_onclick(&#39;" & user & "&#39;)", html)
        Dim delete = Site.Fields(F, "B_delete", "删除选中的用户")
        ' select is added after Fields, without the F prefix.
        delete("select") = user
        Site.PostBack(manager, url, html, delete)
        Assert.Null(Site.Sql("SELECT userId FROM store_users WHERE subjectId = @p0", s))
    End Sub

    <Fact>
    Public Sub AFillInGroupHoldingOnlyItsOwnPlaceholderIsRefused()
        Dim s = SubjectsPagesTests.Subject("自指"), admin = Site.LoggedOn("system", "system")
        ' T_k1 holds nothing but its own placeholder @0, so the page shows dataerror and saves no
        ' question.
        Dim html = Site.Html(Site.PostForm(admin, "secure/storage/listc.aspx?subjectid=" & s, Saved(0, 2, "", "T_test", "首都是__", "T_k0", "北京 @0", "T_k1", "@0", "T_k2", "")))
        Assert.Contains(G.dataerror, html)
        Assert.Null(Site.Sql("SELECT testId FROM t2 WHERE subjectId = @p0", s))
    End Sub

    <Fact>
    Public Sub ABankUserWithAnApostropheGetsItsOwnLinkAndBox()
        Dim s = SubjectsPagesTests.Subject("撇号"), user = "o'b" & SubjectsPagesTests.run
        ' The rows are inserted with parameters so the apostrophe reaches the database unchanged.
        ' testSecure is set so the page lists the bank's users.
        Site.Sql("INSERT INTO users (userId, password, departId) VALUES (@p0, 'pw', 1); INSERT INTO store_users (subjectId, userId) VALUES (@p1, @p0); UPDATE subject SET testSecure = 1 WHERE subjectId = @p1", user, s)
        Dim html = Site.LoggedOn("system", "system").GetStringAsync("secure/storage/index.aspx?subjectid=" & s).Result
        Assert.Contains("javascript:userInfo_onclick(&#39;o\u0027b" & SubjectsPagesTests.run & "&#39;)", html)
        Assert.Contains("value='o&#39;b" & SubjectsPagesTests.run & "'", html)
    End Sub
End Class
