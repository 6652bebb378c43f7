Imports System.Net
Imports G = Resources.globalization

''' <summary>用户与部门的页面，像用户那样打开、填写、提交（站点由 scripts/start 启动）。</summary>
<Collection("site database")>
Public Class UsersPagesTests
    ''' <summary>
    ''' Prefix for controls in the main content area.
    ''' </summary>
    Private Const M As String = "ctl00$mainCopy$"
    ''' <summary>
    ''' Prefix for controls in the ContentPlaceHolder1 area.
    ''' </summary>
    Private Const F As String = "ctl00$ContentPlaceHolder1$"
    ' 本次运行的名字后缀，数据库可能留有以前的运行
    Private Shared ReadOnly run As String = (DateTime.Now.Ticks Mod 100000000).ToString()

    Shared Sub New()
        Site.NewClient().GetStringAsync("Install.aspx").Wait()
    End Sub

    ''' <summary>本单位下的新部门。</summary>
    Private Shared Function Depart(ByVal name As String, Optional ByVal selfReg As Boolean = False, Optional ByVal selfModify As Boolean = False) As Long
        ' Created under department 1, with the alias equal to the suffixed name.
        Return CLng(Site.Sql("INSERT INTO department (parentId, departName, aliasName, selfReg, selfModifyProfile) VALUES (1, @p0, @p0, @p1, @p2); SELECT LAST_INSERT_ID()", name & run, selfReg, selfModify))
    End Function

    ''' <summary>部门中的新用户（密码 pw），返回其用户名。</summary>
    Private Shared Function User(ByVal id As String, ByVal departId As Long) As String
        ' Each user gets the security question 宠物 with answer 咪咪, used by the recovery tests.
        Site.Sql("INSERT INTO users (userId, password, userName, departId, email, question, answer, birthday) VALUES (@p0, 'pw', @p0, @p1, @p2, '宠物', '咪咪', '2000-01-02')", id & run, departId, id & "@example.org")
        Return id & run
    End Function

    ''' <summary>以 id、password 登录后被送往的页面（学生 exam/，其余 secure/assignment.aspx）。</summary>
    Private Shared Function Landing(ByVal id As String, ByVal password As String) As String
        Dim r = Site.Logon(Site.NewClient(), id, password)
        ' The redirect target after logon, or Nothing when the logon response is not a redirect.
        Return If(r.Headers.Location Is Nothing, Nothing, r.Headers.Location.OriginalString)
    End Function

    Private Shared Function Profile(ByVal prefix As String, ByVal button As String, ByVal ParamArray more As String()) As Dictionary(Of String, String)
        ' Common profile fields plus the given button with value 保存, then any extra pairs; all are
        ' prefixed except names starting with "__".
        Return Site.Fields(prefix, {"TB_userName", "张三", "gender", "1", "TB_birthday", "2000-01-02", "TB_email", "z@example.org", button, "保存"}.Concat(more).ToArray())
    End Function

    <Fact>
    Public Sub SelfRegistrationLogsTheNewUserOn()
        Dim d = Depart("自助", selfReg:=True), client = Site.NewClient()
        ' The registration page links to the form for this department; the quote closes the link
        ' string.
        Assert.Contains("newUser.aspx?partId=" & d & "'", client.GetStringAsync("selfreg.aspx").Result)
        Dim r = Site.PostForm(client, "newUser.aspx?partId=" & d, Profile(M, "Btn_save", "TB_userId", "self" & run, "TB_password", "pw", "TB_password_cf", "pw", "TB_question", "q", "TB_answer", "a"))
        ' 新用户凭一张身份票据登录，密码不进网址
        Assert.StartsWith("/secure/logon.aspx?t=", r.Headers.Location.OriginalString)
        Assert.DoesNotContain("pwd=", r.Headers.Location.OriginalString)
        ' Following the ticket logs the new user on and sends it to the student exam page.
        Assert.Equal("/exam/enterexam.aspx", client.GetAsync(r.Headers.Location).Result.Headers.Location.OriginalString)
    End Sub

    <Fact>
    Public Sub AdminAddsOneUser()
        Dim d = Depart("加一")
        ' fromadmin=1 is the admin variant of the same registration form.
        Dim r = Site.PostForm(Site.LoggedOn("system", "system"), "newUser.aspx?fromadmin=1&partId=" & d, Profile(M, "Btn_save", "TB_userId", "one" & run, "TB_password", "pw", "TB_password_cf", "pw", "DDL_lifeDate", "l"))
        Assert.Contains(String.Format(G.newUserOk, "one" & run), Site.Html(r))
        ' The new user can log on with the given password.
        Assert.Equal("/exam/enterexam.aspx", Landing("one" & run, "pw"))
    End Sub

    <Fact>
    Public Sub AdminAddsUsersInABatch()
        Dim d = Depart("批量")
        ' Fields on the batch page carry no prefix.
        Dim r = Site.PostForm(Site.LoggedOn("system", "system"), "department/manage/newUsers.aspx?partId=" & d, Site.Fields("",
            "TB_userId", "b" & run & "_", "TB_start", "1", "TB_end", "3", "TB_password", "pw", "gender", "0", "DDL_lifeDate", "l", "Btn_save", "添加"))
        ' Ids from TB_start to TB_end are listed, separated by spaces.
        Assert.Contains("b" & run & "_1 b" & run & "_2 b" & run & "_3", Site.Html(r))
    End Sub

    <Fact>
    Public Sub AdminAddsADepartmentInTheTree()
        Dim client = Site.LoggedOn("system", "system"), url = "department/manage/DepartmentManagePage.aspx"
        Dim tree = client.GetStringAsync(url).Result
        Dim top = Text.RegularExpressions.Regex.Match(tree, "&#39;(sel\|[0-9_]+)&#39;\)"">本单位<").Groups(1).Value
        ' Selecting the node posts the tree's control name as the event target and the node's sel|
        ' argument.
        Dim html = Site.Html(Site.PostBack(client, url, tree, Site.Fields("", "__EVENTTARGET", M & "departTree", "__EVENTARGUMENT", top)))
        Assert.Contains("value=""本单位""", html)
        Dim added = Site.PostBack(client, url, html, Site.Fields(M, "newChild", "新部门" & run, "BtnAdd", "添加"))
        Assert.Contains("新部门" & run, Site.Html(added))
        ' Exactly one department with that name now sits under department 1.
        Assert.Equal(1L, CLng(Site.Sql("SELECT COUNT(*) FROM department WHERE parentId = 1 AND departName = @p0", "新部门" & run)))
    End Sub

    <Fact>
    Public Sub ManagerResetsAPasswordInTheUserList()
        Dim d = Depart("名单"), u = User("lst", d)
        Dim client = Site.LoggedOn("system", "system"), url = "department/manage/userLIst.aspx?id=" & d
        Assert.Contains(u, client.GetStringAsync(url).Result)
        ' Built by hand because newPwd has no prefix while the other fields use F; Fields applies
        ' one prefix to all of them.
        Dim r = Site.PostForm(client, url, New Dictionary(Of String, String) From {{F & "TB_importUser", u}, {"newPwd", "np"}, {F & "Btn_resetPwd", "重置密码"}})
        Assert.Contains(String.Format(G.userPassworRestOk, "np"), Site.Html(r))
        ' The reset password works at logon.
        Assert.Equal("/exam/enterexam.aspx", Landing(u, "np"))
    End Sub

    <Fact>
    Public Sub DepartmentFeedsGiveTheDepartmentsOfTheRoleRange()
        Dim exam = Depart("考务"), part = Depart("分管"), u = User("feeds", exam)
        Dim child = CLng(Site.Sql("INSERT INTO department (parentId, departName, aliasName) VALUES (@p0, @p1, @p1); SELECT LAST_INSERT_ID()", exam, "下级" & run))
        ' Role 3 over exam and role 2 over part for the same user.
        Site.Sql("INSERT INTO user_roles VALUES (@p0, 3, @p1), (@p0, 2, @p2)", u, exam, part)
        Dim client = Site.LoggedOn(u, "pw")
        ' This feed lists only exam; child="1" because a department sits under it.
        Dim examiner = client.GetStringAsync("secure/departTree/partForExaminer.aspx").Result
        Assert.Contains("<item id=""" & exam & """ text=""考务" & run & """ child=""1"" />", examiner)
        Assert.DoesNotContain("分管" & run, examiner)
        ' This feed lists only part, which has no children.
        Dim partAdmin = client.GetStringAsync("department/manage/myPartForPartAdmin.aspx").Result
        Assert.Contains("<item id=""" & part & """ text=""分管" & run & """ child=""0"" />", partAdmin)
        Assert.DoesNotContain("考务" & run, partAdmin)
        Assert.Contains("<item id=""" & child & """ text=""下级" & run & """", client.GetStringAsync("department/manage/getPartChildren.aspx?id=" & exam).Result)
    End Sub

    <Fact>
    Public Sub AdminNamesADepartmentManager()
        Dim d = Depart("经理"), u = User("mgr", d)
        Dim admin = Site.LoggedOn("system", "system"), url = "department/manage/D.aspx?role=2&id=" & d
        ' 末尾的逗号留下一个空名字：前面的用户已加上，列表重新绑定并说明有用户不存在
        Dim html = Site.Html(Site.PostForm(admin, url, Site.Fields(F, "TB_user", u & ",", "Btn_addUsers", "添加")))
        Assert.Contains(u & "</label>", html)
        Assert.Contains(G.userIsNotExsits, html)
        ' After being named, the user lands on the assignment page rather than the exam page.
        Assert.Equal("/secure/assignment.aspx", Landing(u, "pw"))
        ' Posted on the response from the add. tb_selectUser is unprefixed, and an empty
        ' __EVENTTARGET leaves the named button as the only trigger.
        html = Site.Html(Site.PostBack(admin, url, html, Site.Fields("", "tb_selectUser", u & ",", "__EVENTTARGET", "", F & "btn_del", "去掉选中的用户")))
        Assert.DoesNotContain(u & "</label>", html)
        ' The trailing comma again leaves an empty name, so the same message shows.
        Assert.Contains(G.userIsNotExsits, html)
    End Sub

    <Fact>
    Public Sub PasswordFoundByTheSecurityQuestion()
        Dim u = User("ask", Depart("问题")), client = Site.NewClient()
        ' Anonymous client; asking for the question redirects to the question page for that user.
        Dim r = Site.PostForm(client, "secure/RecoverPasswd.aspx", Site.Fields("", "TB_user", u, "BtnFind1", "回答密码问题"))
        Assert.Equal("/secure/RecoverPasswd1.aspx?userid=" & u, r.Headers.Location.OriginalString)
        Dim html = client.GetStringAsync(r.Headers.Location).Result
        Assert.Contains("宠物", html)
        ' Posts back to the redirect target, whose leading slash resolves against the site root.
        r = Site.PostBack(client, r.Headers.Location.OriginalString, html, Site.Fields(M, "TB_answer", "咪咪", "Btn_save", "确定"))
        Assert.Contains(String.Format(G.passwordFound, "pw"), Site.Html(r))
    End Sub

    <Fact>
    Public Sub PasswordResetThroughTheMailedLink()
        Dim u = User("mail", Depart("邮件")), client = Site.NewClient()
        ' The given email matches the address stored for the user.
        Dim r = Site.PostForm(client, "secure/RecoverPasswd2.aspx?userid=" & u, Site.Fields(M, "TB_email", "mail@example.org", "BtnFind2", "发送"))
        Assert.Contains(G.passwordSended, Site.Html(r))
        Dim link = "secure/restNewPwd.aspx?loginId=" & u & "&checkcode="
        Dim mail = Site.MailContaining(link)
        ' The check code is the run of word characters after "checkcode=", searched from where the
        ' link appears in the mail.
        Dim url = link & Text.RegularExpressions.Regex.Match(mail.Substring(mail.IndexOf(link)), "checkcode=(\w+)").Groups(1).Value
        r = Site.PostForm(client, url, Site.Fields(M, "TB_password", "fromMail", "TB_password_cf", "fromMail", "Btn_save", "保存"))
        Assert.Contains(G.success, Site.Html(r))
        ' The password set through the mailed link works at logon.
        Assert.Equal("/exam/enterexam.aspx", Landing(u, "fromMail"))
    End Sub

    <Fact>
    Public Sub UserChangesThePassword()
        Dim u = User("chg", Depart("改密"))
        ' Fields on this page carry no prefix; TB_pwd is the current password.
        Dim r = Site.PostForm(Site.LoggedOn(u, "pw"), "xgmm.aspx", Site.Fields("", "TB_pwd", "pw", "TB_password", "changed", "TB_password_cf", "changed", "Btn_save", "修改密码"))
        Assert.Contains(G.success, Site.Html(r))
        Assert.Equal("/exam/enterexam.aspx", Landing(u, "changed"))
    End Sub

    <Fact>
    Public Sub UserEditsTheProfileAndOthersSeeIt()
        ' Self-editing is allowed only because the department was created with selfModify on.
        Dim u = User("own", Depart("资料", selfModify:=True))
        Dim r = Site.PostForm(Site.LoggedOn(u, "pw"), "secure/editselfinfo.aspx", Profile(M, "Btn_save"))
        Assert.Contains(G.success, Site.Html(r))
        ' Another user's view of the profile shows the saved name and email.
        Dim card = Site.LoggedOn("system", "system").GetStringAsync("department/userinfo.aspx?userid=" & u).Result
        Assert.Contains("value=""张三""", card)
        Assert.Contains("mailto:z@example.org", card)
    End Sub

    <Fact>
    Public Sub ManagerSetsTheExpiryOfTheListedUsers()
        Dim d = Depart("有效期"), u = User("exp", d)
        Dim client = Site.LoggedOn("system", "system"), url = "department/manage/userLIst.aspx?id=" & d
        ' 名单中不存在的用户只被指出，其后的用户照样设置，列表重新绑定
        Dim r = Site.PostForm(client, url, Site.Fields(F, "TB_importUser", "nobody" & run & "," & u, "exp", "R_add", "TB_exp", "2031-02-03", "Btn_changeExp", "确定"))
        Dim html = Site.Html(r)
        Assert.Contains(G.userIsNotExsits, html)
        ' The rebound list shows the new date as yyyy-MM-dd.
        Assert.Contains("<td>2031-02-03</td>", html)
        Assert.Equal(New Date(2031, 2, 3), CDate(Site.Sql("SELECT lifeToDate FROM users WHERE userId = @p0", u)))
    End Sub

    <Fact>
    Public Sub AdminDeletesATopLevelDepartment()
        ' parentId 0 makes it a top-level department beside 本单位.
        Dim id = CLng(Site.Sql("INSERT INTO department (parentId, departName, aliasName) VALUES (0, @p0, @p0); SELECT LAST_INSERT_ID()", "顶层" & run))
        Dim client = Site.LoggedOn("system", "system"), url = "department/manage/DepartmentManagePage.aspx"
        Dim tree = client.GetStringAsync(url).Result
        Dim node = Text.RegularExpressions.Regex.Match(tree, "&#39;(sel\|[0-9_]+)&#39;\)"">顶层" & run & "<").Groups(1).Value
        Dim html = Site.Html(Site.PostBack(client, url, tree, Site.Fields("", "__EVENTTARGET", M & "departTree", "__EVENTARGUMENT", node)))
        Dim r = Site.PostBack(client, url, html, Site.Fields(M, "BtnDelPart", "删除部门"))
        ' A 200 response means deleting a top-level department did not end in an error page or a
        ' redirect.
        Assert.Equal(HttpStatusCode.OK, r.StatusCode)
        html = Site.Html(r)
        Assert.DoesNotContain("顶层" & run, html)
        Assert.Null(Site.Sql("SELECT departId FROM department WHERE departId = @p0", id))
        ' 删除后，点留下的顶层部门选中的就是它
        node = Text.RegularExpressions.Regex.Match(html, "&#39;(sel\|[0-9_]+)&#39;\)"">本单位<").Groups(1).Value
        ' Selecting the remaining top-level department confirms the tree still works after the
        ' delete.
        html = Site.Html(Site.PostBack(client, url, html, Site.Fields("", "__EVENTTARGET", M & "departTree", "__EVENTARGUMENT", node)))
        Assert.Contains("value=""本单位""", html)
    End Sub

    <Fact>
    Public Sub UserPagesEncodeTheTextTheyShow()
        Dim u = User("enc", Depart("编码")), admin = Site.LoggedOn("system", "system")
        ' An email with "<" is written directly, bypassing the site's own checks.
        Site.Sql("UPDATE users SET email = 'a<b@example.org' WHERE userId = @p0", u)
        Assert.Contains(">a&lt;b@example.org<", admin.GetStringAsync("department/userinfo.aspx?userid=" & u).Result)
        ' An unknown id containing "<" is echoed HTML-encoded ahead of the not-exists message.
        Assert.Contains("a&lt;" & run & G.userIsNotExsits, admin.GetStringAsync("secure/edituserinfo.aspx?userid=" & Uri.EscapeDataString("a<" & run)).Result)
        ' An anonymous request; "%3C" in the URL becomes "<" in loginId, which the page shows
        ' encoded.
        Assert.Contains(">x&lt;1</span>", Site.NewClient().GetStringAsync("secure/restNewPwd.aspx?loginId=x%3C1&checkcode=c").Result)
    End Sub
End Class
