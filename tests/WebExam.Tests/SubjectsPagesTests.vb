Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions
Imports G = Resources.globalization

''' <summary>科目树、树菜单缓存、科目树菜单与用户角色的页面，像用户那样打开、填写、提交（站点由 scripts/start 启动）。</summary>
<Collection("site database")>
Public Class SubjectsPagesTests
    ''' <summary>
    ''' Name prefix of controls inside the master page's main content area.
    ''' </summary>
    Private Const M As String = "ctl00$mainCopy$"
    ' 本次运行的名字后缀，数据库可能留有以前的运行
    Friend Shared ReadOnly run As String = (DateTime.Now.Ticks Mod 100000000).ToString()

    ''' <summary>
    ''' Installs through the site itself once, before this class's first test.
    ''' </summary>
    Shared Sub New()
        Site.NewClient().GetStringAsync("Install.aspx").Wait()
    End Sub

    ''' <summary>parentId（1 为安装时建立的顶层科目）下的新科目。</summary>
    Friend Shared Function Subject(ByVal name As String, Optional ByVal parentId As Long = 1) As Long
        ' Inserts straight into the table, so the test does not depend on the tree page. CLng
        ' converts the id returned by LAST_INSERT_ID.
        Return CLng(Site.Sql("INSERT INTO subject (parentId, subjectName) VALUES (@p0, @p1); SELECT LAST_INSERT_ID()", parentId, name & run))
    End Function

    ''' <summary>新用户（密码 pw），有角色 role（4 题库管理员，5 内容管理员）于范围 rangeId；返回登录后的客户端。</summary>
    Friend Shared Function RoleUser(ByVal id As String, ByVal role As Integer, ByVal rangeId As Long) As Http.HttpClient
        ' @p0 serves as both userId and userName. The user_roles values are in the table's column
        ' order: user, role, range.
        Site.Sql("INSERT INTO users (userId, password, userName, departId) VALUES (@p0, 'pw', @p0, 1); INSERT INTO user_roles VALUES (@p0, @p1, @p2)", id & run, role, rangeId)
        Return Site.LoggedOn(id & run, "pw")
    End Function

    ''' <summary>树中文字为 text 的节点的选中参数（sel|路径）。</summary>
    Private Shared Function Node(ByVal html As String, ByVal text As String) As Dictionary(Of String, String)
        ' Finds the tree link whose visible text is text and takes its postback argument; for
        ' example, "...&#39;sel|1_7&#39;)"">甲<" gives "sel|1_7". If no link matches, the argument
        ' is "".
        Return Site.Fields("", "__EVENTTARGET", M & "subTree", "__EVENTARGUMENT", Regex.Match(html, "&#39;(sel\|[0-9_]+)&#39;\)"">" & text & "<").Groups(1).Value)
    End Function

    <Fact>
    Public Sub AdminEditsTheSubjectTree()
        Dim client = Site.LoggedOn("system", "system"), url = "secure/storage/SubjectTreePage.aspx"
        Dim html = client.GetStringAsync(url).Result
        ' Each postback uses the HTML of the previous response, so view state carries the
        ' selection and tree state forward.
        html = Site.Html(Site.PostBack(client, url, html, Node(html, "全部科目")))
        ' Selecting the top-level subject shows a link to its test administrators.
        Assert.Contains("href=""testadmin.aspx?subject=1""", html)
        ' Both new subjects are added under the currently selected node.
        html = Site.Html(Site.PostBack(client, url, html, Site.Fields(M, "newChild", "甲" & run, "BtnAdd", "添加")))
        html = Site.Html(Site.PostBack(client, url, html, Site.Fields(M, "newChild", "乙" & run, "BtnAdd", "添加")))
        html = Site.Html(Site.PostBack(client, url, html, Node(html, "乙" & run)))
        html = Site.Html(Site.PostBack(client, url, html, Site.Fields(M, "TB_partName", "乙改" & run, "Btn_save", "改名")))
        ' A clicked image button sends name.x and name.y coordinates; any values act as the click
        ' that moves the selected subject to the top.
        html = Site.Html(Site.PostBack(client, url, html, Site.Fields(M, "Im_top.x", "1", "Im_top.y", "1")))
        ' 乙改 must occur at a position from 0 up to where 甲 occurs, so it is listed first; -1 (not
        ' found) fails.
        Assert.InRange(html.IndexOf(">乙改" & run & "<"), 0, html.IndexOf(">甲" & run & "<"))
        Dim id = Site.Sql("SELECT subjectId FROM subject WHERE subjectName = @p0 AND parentId = 1", "乙改" & run)
        ' Moving to the top stores orderNo 1.
        Assert.Equal(1, CInt(Site.Sql("SELECT orderNo FROM subject WHERE subjectId = @p0", id)))
        html = Site.Html(Site.PostBack(client, url, html, Site.Fields(M, "BtnDelPart", "删除科目")))
        Assert.DoesNotContain("乙改" & run, html)
        ' ExecuteScalar yields Nothing once the row is gone.
        Assert.Null(Site.Sql("SELECT subjectId FROM subject WHERE subjectId = @p0", id))
        ' 删除后，点下一个同级科目选中的就是它
        html = Site.Html(Site.PostBack(client, url, html, Node(html, "甲" & run)))
        ' The selected subject's name shows up as a text box value.
        Assert.Contains("value=""甲" & run & """", html)
    End Sub

    <Fact>
    Public Sub TreeFeedsGiveTheSubjectsOfTheRoleRange()
        Dim p = Subject("科"), c = Subject("目", p)
        Dim store = RoleUser("store", 4, p)
        ' child="1" because c sits under p.
        Assert.Contains("<item id=""" & p & """ text=""科" & run & """ child=""1"" />", store.GetStringAsync("secure/subjectTree/subjectForStoreAdmin.aspx").Result)
        ' This user has no content role, so the content feed is an empty tree.
        Assert.Equal("<?xml version=""1.0""?><tree id=""0""></tree>", store.GetStringAsync("secure/subjectTree/subjectForCMSAdmin.aspx").Result)
        Assert.Contains("<item id=""" & p & """ text=""科" & run & """ child=""1"" />", RoleUser("cms", 5, p).GetStringAsync("secure/subjectTree/subjectForCMSAdmin.aspx").Result)
        ' Children of p are served to any logged-on user with rights over p; c has none of its
        ' own, hence child="0".
        Dim children = store.GetStringAsync("department/manage/getSubjectChildren.aspx?id=" & p).Result
        Assert.Contains("<tree id=""" & p & """>", children)
        Assert.Contains("<item id=""" & c & """ text=""目" & run & """ child=""0"" />", children)
        Assert.Contains("<td>" & "store" & run & "</td>", store.GetStringAsync("secure/storage/testadmin.aspx?subject=" & p).Result)
    End Sub

    <Fact>
    Public Sub AdminAddsAndRemovesATestAdmin()
        ' u gets no role at first; the page is expected to grant role 4.
        Dim p = Subject("管理"), u = "sadmin" & run, url = "secure/storage/testadmin.aspx?subject=" & p
        Site.Sql("INSERT INTO users (userId, password, userName, departId) VALUES (@p0, 'pw', @p0, 1)", u)
        Dim admin = Site.LoggedOn("system", "system")
        ' A user id that does not exist is rejected with the not-exists message.
        Assert.Contains(G.userIsNotExsits, Site.Html(Site.PostForm(admin, url, Site.Fields("", "TB_User", "nobody" & run, "Btn_add", "添加"))))
        ' Fields on this page carry no prefix.
        Dim html = Site.Html(Site.PostForm(admin, url, Site.Fields("", "TB_User", u, "Btn_add", "添加")))
        Assert.Contains("<td>" & u & "</td>", html)
        Assert.Equal(4, CInt(Site.Sql("SELECT role FROM user_roles WHERE userId = @p0 AND rangeId = @p1", u, p)))
        ' A GridView delete link posts its own control name as the event target and "Delete$0"
        ' (first row) as the argument.
        html = Site.Html(Site.PostBack(admin, url, html, Site.Fields("", "__EVENTTARGET", "GridView1", "__EVENTARGUMENT", "Delete$0")))
        Assert.DoesNotContain("<td>" & u & "</td>", html)
        ' No role row of any kind remains for u.
        Assert.Null(Site.Sql("SELECT role FROM user_roles WHERE userId = @p0", u))
    End Sub

    <Fact>
    Public Sub AdminClearsTheTreeCaches()
        Dim p = Subject("缓存"), admin = Site.LoggedOn("system", "system")
        ' Fetching a subject's children writes that subject's cache file.
        admin.GetStringAsync("department/manage/getSubjectChildren.aspx?id=" & p).Wait()
        ' The cache file sits in the web project's data/cache/subject folder, named after the
        ' subject id.
        Dim cached = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "WebExamWeb", "data", "cache", "subject", p & ".xml")
        Assert.True(File.Exists(cached))
        Dim r = Site.PostForm(admin, "secure/onlysystem/cache.aspx", Site.Fields(M, "Btn_delSubject", "清除科目树缓存"))
        Assert.Contains(G.success, Site.Html(r))
        Assert.False(File.Exists(cached))
        ' A non-system user is redirected (302) instead of getting the page; the redirect is
        ' visible because the client does not follow it.
        Assert.Equal(HttpStatusCode.Found, RoleUser("nocache", 4, 0).GetAsync("secure/onlysystem/cache.aspx").Result.StatusCode)
    End Sub

    <Fact>
    Public Sub ContentManagerSetsReviewForItsSubject()
        Dim p = Subject("审核"), url = "cms/admin/cmsSecure.aspx?id=" & p
        ' Content pages use the ContentPlaceHolder1 prefix. "secure" is a radio group whose chosen
        ' value is RB_checkup.
        Site.PostForm(RoleUser("review", 5, p), url, Site.Fields("ctl00$ContentPlaceHolder1$", "secure", "RB_checkup", "Btn_ok", "确定"))
        Assert.True(CBool(Site.Sql("SELECT cmsSecure FROM subject WHERE subjectId = @p0", p)))
    End Sub

    <Fact>
    Public Sub AdminSeesAndRemovesTheRolesOfAUser()
        Dim p = Subject("角色"), u = "roles" & run
        RoleUser("roles", 4, p)
        Dim admin = Site.LoggedOn("system", "system")
        ' The roles page shows the range as a subject path from the top.
        Assert.Contains("全部科目/角色" & run, admin.GetStringAsync("department/manage/manageUserRole.aspx?userid=" & u).Result)
        Dim url = "secure/edituserinfo.aspx?userid=" & u, html = admin.GetStringAsync(url).Result
        Assert.Contains("题库管理员", html)
        Dim profile = Site.Fields(M, "TB_userName", "李四", "gender", "0", "TB_birthday", "2001-02-03", "TB_email", "l@example.org", "Btn_save", "保存")
        ' Posted on the HTML of the first GET, not on a later response.
        Assert.Contains(G.success, Site.Html(Site.PostBack(admin, url, html, profile)))
        Assert.Equal("李四", Site.Sql("SELECT userName FROM users WHERE userId = @p0", u))
        ' Again posted on the first GET's HTML; row 0 of the roles grid is the only role u has.
        html = Site.Html(Site.PostBack(admin, url, html, Site.Fields("", "__EVENTTARGET", M & "GV_roles", "__EVENTARGUMENT", "Delete$0")))
        Assert.DoesNotContain("题库管理员", html)
        Assert.Null(Site.Sql("SELECT role FROM user_roles WHERE userId = @p0", u))
    End Sub

    <Fact>
    Public Sub AdminDeletesTheVisibleRootAndTheTreeFallsBackToTheNextOne()
        ' 次序在“全部科目”之前的顶层科目成为树的根
        Dim id = CLng(Site.Sql("INSERT INTO subject (parentId, subjectName, orderNo) VALUES (0, @p0, -1); SELECT LAST_INSERT_ID()", "根" & run))
        Dim client = Site.LoggedOn("system", "system"), url = "secure/storage/SubjectTreePage.aspx"
        Dim html = client.GetStringAsync(url).Result
        html = Site.Html(Site.PostBack(client, url, html, Node(html, "根" & run)))
        Dim r = Site.PostBack(client, url, html, Site.Fields(M, "BtnDelPart", "删除科目"))
        ' A 200 response means deleting the root did not end in an error page or a redirect.
        Assert.Equal(HttpStatusCode.OK, r.StatusCode)
        html = Site.Html(r)
        Assert.DoesNotContain("根" & run, html)
        Assert.Contains(">全部科目<", html)
        Assert.Null(Site.Sql("SELECT subjectId FROM subject WHERE subjectId = @p0", id))
    End Sub

    <Fact>
    Public Sub TreePageOpensWithNoTopLevelSubject()
        ' Moves every top-level subject out of reach so the page opens with none. Tests in the
        ' shared collection do not run at the same time, so no other test sees this state.
        Site.Sql("UPDATE subject SET parentId = -1 WHERE parentId = 0")
        Try
            Dim r = Site.LoggedOn("system", "system").GetAsync("secure/storage/SubjectTreePage.aspx").Result
            Assert.Equal(HttpStatusCode.OK, r.StatusCode)
            Assert.Contains("科目管理", Site.Html(r))
        Finally
            ' Runs even if an assertion fails, putting every subject with parentId -1 back at the
            ' top level.
            Site.Sql("UPDATE subject SET parentId = 0 WHERE parentId = -1")
        End Try
    End Sub
End Class
