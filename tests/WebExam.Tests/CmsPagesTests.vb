Imports System.IO
Imports System.Net
Imports G = Resources.globalization

''' <summary>内容（栏目、文章、审核、新闻）与系统页面（设置、日志、服务器文件、压缩包），像用户那样打开、填写、提交（站点由 scripts/start 启动）。</summary>
<Collection("site database")>
Public Class CmsPagesTests
    ''' <summary>
    ''' This is the name prefix that ASP.NET gives to form fields of controls inside the master
    ''' page's content area.
    ''' </summary>
    Private Const M As String = "ctl00$mainCopy$"
    ' 本次运行的名字后缀，数据库可能留有以前的运行
    Private Shared ReadOnly run As String = (DateTime.Now.Ticks Mod 100000000).ToString()
    ''' <summary>
    ''' This is the site folder, three levels above the test output directory. Tests read and write
    ''' its files directly.
    ''' </summary>
    Private Shared ReadOnly web As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "WebExamWeb")

    ''' <summary>
    ''' Install.aspx is requested once, and the constructor blocks until it answers, so the site is
    ''' installed before any test of this class runs.
    ''' </summary>
    Shared Sub New()
        Site.NewClient().GetStringAsync("Install.aspx").Wait()
    End Sub

    ''' <summary>新用户 id（密码 pw），role 不为 0 时有该角色（5 内容管理员）于范围 rangeId；返回登录后的客户端。</summary>
    Private Shared Function Client(ByVal id As String, Optional ByVal role As Integer = 0, Optional ByVal rangeId As Long = 0) As Http.HttpClient
        ' The user is inserted directly: department 1, plain password 'pw', and a display name
        ' equal to the suffixed id.
        Site.Sql("INSERT INTO users (userId, password, userName, departId) VALUES (@p0, 'pw', @p0, 1)", id & run)
        ' user_roles takes positional values in the order user, role, range.
        If role <> 0 Then Site.Sql("INSERT INTO user_roles VALUES (@p0, @p1, @p2)", id & run, role, rangeId)
        ' The returned client is already logged in as the new user.
        Return Site.LoggedOn(id & run, "pw")
    End Function

    ''' <summary>顶层科目下的新科目，其中的内容须审核后发布。</summary>
    Private Shared Function SecureSubject(ByVal name As String) As Long
        ' The insert and LAST_INSERT_ID run in one batch on the same connection, so the scalar
        ' returned is the new subject's id.
        Return CLng(Site.Sql("INSERT INTO subject (parentId, subjectName, cmsSecure) VALUES (1, @p0, 1); SELECT LAST_INSERT_ID()", name & run))
    End Function

    ''' <summary>userId 在科目 subjectId 中的一条待审核的内容（kind：1 文章，2 新闻，3 练习），返回其编号。</summary>
    Private Shared Function Item(ByVal userId As String, ByVal kind As Integer, ByVal title As String, ByVal subjectId As Long) As Long
        ' Status 0 is the waiting state. The title goes into the subject column with the run
        ' suffix added, and the new content id is returned.
        Return CLng(Site.Sql("INSERT INTO content (kind, userId, subject, subjectId, status, addTime) VALUES (@p0, @p1, @p2, @p3, 0, NOW()); SELECT LAST_INSERT_ID()", kind, userId, title & run, subjectId))
    End Function

    ''' <summary>复选框 select 选中 ids（逗号分开，如浏览器所交），按下 button。</summary>
    Private Shared Function Checked(ByVal ids As String, ByVal button As String) As Dictionary(Of String, String)
        ' A checkbox group is posted as one "select" field whose values are comma-joined. The
        ' button field only has to be present; its value is arbitrary.
        Return New Dictionary(Of String, String) From {{"select", ids}, {button, "x"}}
    End Function

    Private Shared Function Exists(ByVal id As Long) As Boolean
        ' This relies on Site.Sql returning Nothing when the query finds no row.
        Return Site.Sql("SELECT contentId FROM content WHERE contentId = @p0", id) IsNot Nothing
    End Function

    <Fact>
    Public Sub UserKeepsACatalogTreeWhoseEntriesAreSubjectsToWriteIn()
        Dim c = Client("cat"), url = "cms/admin/editMyCatalog.aspx"
        ' Each post sends the target node in selectedId, a run-suffixed name, and the button that
        ' was pressed.
        Dim post = Sub(selected As String, name As String, button As String) Site.PostForm(c, url, New Dictionary(Of String, String) From {{"selectedId", selected}, {"newName", name & run}, {button, "x"}})
        ' The lookup goes by run-suffixed name and yields Nothing once the subject is gone, as
        ' checked at the end of the test.
        Dim subject = Function(name As String) Site.Sql("SELECT subjectId FROM subject WHERE subjectName = @p0", name & run)
        ' An empty selectedId adds at the top level. The next post adds 古诗 under 语文, and the
        ' rename keeps 古诗's id under the new name 唐诗.
        post("", "语文", "Btn_add")
        post(subject("语文"), "古诗", "Btn_add")
        post(subject("古诗"), "唐诗", "Btn_rename")
        Dim top = subject("语文"), id = subject("唐诗")
        Dim xml = c.GetStringAsync("cms/admin/myCatalog.aspx").Result
        ' The tree XML must show 唐诗 as the only child nested in 语文.
        Assert.Matches("<item id=""" & top & """ text=""语文" & run & """>\s*<item id=""" & id & """ text=""唐诗" & run & """ />\s*</item>", xml)
        ' The editor page for that catalog shows its path, 语文 and then 唐诗.
        Assert.Matches("语文" & run & ".*唐诗" & run & "</span>", c.GetStringAsync("cms/admin/editonline.aspx?catalogId=" & id).Result)
        ' Deleting the top entry also removes its child: the tree has no items left, and the 唐诗
        ' subject row is gone.
        post(top, "", "Btn_delete")
        Assert.DoesNotContain("<item", c.GetStringAsync("cms/admin/myCatalog.aspx").Result)
        Assert.Null(subject("唐诗"))
    End Sub

    <Fact>
    Public Sub WriterAddsAnArticleThatWaitsForReviewAndEditsIt()
        Dim p = SecureSubject("栏"), writer = Client("wr"), url = "cms/admin/editonline.aspx?catalogId=" & p
        ' The editor shows the catalog path, starting from the root 全部科目.
        Assert.Contains("全部科目/栏" & run, writer.GetStringAsync(url).Result)
        ' The field names are given with the master-page prefix M. Saving into a subject that
        ' requires review reports success.
        Dim r = Site.PostForm(writer, url, Site.Fields(M, "newstitle", "文章" & run, "newscontent", "<p>正文</p>", "Btnadd", "保存"))
        Assert.Contains(G.success, Site.Html(r))
        ' Because the subject needs review, the new article is expected at status 0.
        Dim id = CLng(Site.Sql("SELECT contentId FROM content WHERE userId = @p0 AND kind = 1 AND subjectId = @p1 AND status = 0", "wr" & run, p))
        ' The body is stored as data/cms/{id}.html and is served back exactly as it was posted.
        Assert.Equal("<p>正文</p>", writer.GetStringAsync("data/cms/" & id & ".html").Result)
        url = "cms/admin/editonline.aspx?id=" & id
        Dim html = writer.GetStringAsync(url).Result
        Assert.Contains("value=""文章" & run & """", html)
        ' PostBack resubmits the fetched edit page, so the save updates the same content row
        ' instead of adding a new one.
        Site.PostBack(writer, url, html, Site.Fields(M, "newstitle", "改过" & run, "newscontent", "<p>改</p>", "Btnadd", "保存"))
        Assert.Equal("改过" & run, Site.Sql("SELECT subject FROM content WHERE contentId = @p0", id))
    End Sub

    <Fact>
    Public Sub WriterDeletesTwoAtOnceFromMyArticlesAndMyExercises()
        Dim writer = Client("mine")
        For Each page In {"myArticle", "myExercise"}
            ' Kind 1 is an article and kind 3 is an exercise. Two items are added in subject 1 and
            ' titled with the page name.
            Dim ids = {Item("mine" & run, If(page = "myArticle", 1, 3), page, 1), Item("mine" & run, If(page = "myArticle", 1, 3), page, 1)}
            Dim url = "cms/admin/" & page & ".aspx", html = writer.GetStringAsync(url).Result
            Assert.Contains(">" & page & run & "</a>", html)
            ' Both ids go in one comma-joined select field, the way a browser posts two ticked
            ' boxes.
            Dim r = Site.PostBack(writer, url, html, Checked(String.Join(",", ids), M & "Btn_Delete"))
            Assert.Equal(HttpStatusCode.OK, r.StatusCode)
            Assert.False(ids.Any(AddressOf Exists))
        Next
    End Sub

    <Fact>
    Public Sub ReviewerAllowsAndDeletesWhatWasWritten()
        ' Role 5 is the content manager, scoped to the new subject. The item's author need not
        ' exist as a user.
        Dim p = SecureSubject("审"), reviewer = Client("rev", 5, p), id = Item("someone", 1, "待审", p)
        ' This page uses a different content placeholder prefix from the M used elsewhere.
        Dim url = "cms/admin/checkupCMS.aspx", prefix = "ctl00$ContentPlaceHolder1$", html = reviewer.GetStringAsync(url).Result
        Assert.Contains(">待审" & run & "</a>", html)
        ' Allowing the item sets its status to 2, and the page shows it with the published icon.
        html = Site.Html(Site.PostBack(reviewer, url, html, Checked(id, prefix & "Btn_allow")))
        Assert.Equal(2, CInt(Site.Sql("SELECT status FROM content WHERE contentId = @p0", id)))
        Assert.Contains("src=""../../images/standard_msg_ok.gif"" alt=""已发布""", html)
        Site.PostBack(reviewer, url, html, Checked(id, prefix & "Btn_Delete"))
        Assert.False(Exists(id))
    End Sub

    <Fact>
    Public Sub AdminPublishesNewsOnTheHomePageAndEditsIt()
        ' The built-in system account acts as administrator.
        Dim admin = Site.LoggedOn("system", "system")
        Dim r = Site.PostForm(admin, "news/admin/addnews.aspx", Site.Fields(M, "newstitle", "新闻" & run, "newscontent", "<b>今天</b>", "Btnadd", "保存"))
        ' A successful save redirects to the administrator's news list.
        Assert.Equal("/news/admin/mynews.aspx", r.Headers.Location.OriginalString)
        ' News from the administrator is stored as kind 2 with status 2 right away, with no review
        ' step.
        Dim id = Site.Sql("SELECT contentId FROM content WHERE subject = @p0 AND kind = 2 AND status = 2", "新闻" & run)
        ' An anonymous visitor's home page links the news title to its stored HTML file.
        Assert.Contains("<a href='data/cms/" & id & ".html' target=""_blank"">新闻" & run & "</a>", Site.NewClient().GetStringAsync("Index.aspx").Result)
        Dim url = "news/admin/addnews.aspx?edit=1&id=" & id, html = admin.GetStringAsync(url).Result
        ' The edit page shows the saved body HTML-encoded inside the form.
        Assert.Contains("&lt;b&gt;今天&lt;/b&gt;", html)
        Site.PostBack(admin, url, html, Site.Fields(M, "newstitle", "更正" & run, "newscontent", "<b>明天</b>", "Btnadd", "保存"))
        Assert.Equal("更正" & run, Site.Sql("SELECT subject FROM content WHERE contentId = @p0", id))
    End Sub

    <Fact>
    Public Sub NewsDeletedFromMyNews()
        ' A waiting news item (kind 2, subject -1) is inserted directly for the system user.
        Dim admin = Site.LoggedOn("system", "system"), id = Item("system", 2, "旧闻", -1), url = "news/admin/mynews.aspx"
        Dim html = admin.GetStringAsync(url).Result
        Assert.Contains(">旧闻" & run & "</a>", html)
        ' The GridView delete event targets row 0, so the new item is expected to be the first row
        ' of the list.
        html = Site.Html(Site.PostBack(admin, url, html, Site.Fields("", "__EVENTTARGET", M & "GridView1", "__EVENTARGUMENT", "Delete$0")))
        Assert.DoesNotContain("旧闻" & run, html)
        Assert.False(Exists(id))
    End Sub

    <Fact>
    Public Sub CommentPostEndsQuietlyOrSendsAnUnknownKindToTheMessagePage()
        ' An anonymous client posts to the comment page, with work, test and class passed in the
        ' query string.
        Dim c = Site.NewClient(), url = "cms/exercise/work/comment/newcomment.aspx?work=1&test=2&class=s"
        For Each answer In {"答案", "<b>答案</b>"}
            ' plainTextBox is "1" for the plain answer and "0" for the HTML one. Both are expected
            ' to end in an empty 200 response.
            Dim posted = Site.PostForm(c, url, Site.Fields("", "test_0", answer, "plainTextBox", If(answer.StartsWith("<"), "0", "1"), "Bttj", "提交"))
            Assert.Equal(HttpStatusCode.OK, posted.StatusCode)
            Assert.Equal("", Site.Html(posted))
        Next
        ' Any other plainTextBox value, here "2", redirects to the message page with the
        ' unknown-error code.
        Dim r = Site.PostForm(c, url, Site.Fields("", "plainTextBox", "2", "Bttj", "提交"))
        Assert.Equal("/msg.htm?jm=unkownerror", r.Headers.Location.OriginalString)
    End Sub

    <Fact>
    Public Sub AdminSendsATestMailAndUploadsTheLicenceFile()
        Dim admin = Site.LoggedOn("system", "system"), url = "secure/onlysystem/config.aspx", html = admin.GetStringAsync(url).Result
        Assert.Contains("value=""127.0.0.1:2525""", html)
        ' A test mail to a run-specific address must report success and then be found by
        ' Site.MailContaining.
        Dim r = Site.PostBack(admin, url, html, Site.Fields(M, "TB_userId", "u", "TB_password", "p", "TB_send", "cfg" & run & "@127.0.0.1", "Btn_test", "x"))
        Assert.Contains(G.TestEmailServerOk, Site.Html(r))
        Assert.NotNull(Site.MailContaining("cfg" & run & "@127.0.0.1"))
        ' 测试的是填入而未保存的服务器：那里无人收信，就报失败
        r = Site.PostBack(admin, url, html, Site.Fields(M, "TB_mailServer", "127.0.0.1:1", "TB_userId", "u", "TB_password", "p", "TB_send", "cfg" & run & "@127.0.0.1", "Btn_test", "x"))
        ' Only the part of the failure text before its first placeholder is compared, because the
        ' rest is filled in at run time.
        Assert.Contains(G.TestEmailServerFail.Split("{"c)(0), Site.Html(r))
        Dim licence = Text.Encoding.ASCII.GetBytes("licence " & run)
        ' Button2 uploads the licence file. It must land in the site root with the same bytes that
        ' were sent.
        Site.PostBack(admin, url, html, Site.Fields(M, "Button2", "x"), New Site.Upload With {.field = M & "Fpath", .name = "my.QZn", .data = licence})
        Assert.Equal(licence, File.ReadAllBytes(Path.Combine(web, "my.QZn")))
    End Sub

    <Fact>
    Public Sub AdminReadsTheLogWithAPageErrorAndPurgesOldEntries()
        ' One entry is dated 2001 and one is dated now, so a purge cut-off in 2002 separates them.
        Site.Sql("INSERT INTO log (logTime, userId, message) VALUES ('2001-01-01', 'old', @p0), (NOW(), 'new', @p1)", "旧日志" & run, "新日志" & run)
        Dim admin = Site.LoggedOn("system", "system"), url = "secure/onlysystem/log.aspx"
        ' 一个用母版的页面出错（交来的视图状态坏了）
        Dim failed = admin.PostAsync("cms/admin/myArticle.aspx?err=" & run, New Http.FormUrlEncodedContent(Site.Fields("", "__VIEWSTATE", "!"))).Result
        ' The broken view state makes the master-page page fail with status 500, and that error is
        ' expected to be logged.
        Assert.Equal(HttpStatusCode.InternalServerError, failed.StatusCode)
        Dim html = admin.GetStringAsync(url).Result
        Assert.Contains("新日志" & run, html)
        ' The log page must show the failing page's path together with its query string.
        Assert.Contains("/cms/admin/myArticle.aspx?err=" & run, html)
        ' Purging before 2002-01-01 must remove the 2001 entry and keep the current one.
        Site.PostBack(admin, url, html, Site.Fields("", "TB_start", "2002-01-01", "Button1", "删除"))
        Assert.Null(Site.Sql("SELECT logId FROM log WHERE message = @p0", "旧日志" & run))
        Assert.NotNull(Site.Sql("SELECT logId FROM log WHERE message = @p0", "新日志" & run))
    End Sub

    <Fact>
    Public Sub UserUploadsRenamesAndDeletesServerFilesInTheEditorsDialog()
        ' Each user's files live under data/users/{userId}/public. A subfolder is created straight
        ' on disk.
        Dim c = Client("files"), folder = Path.Combine(web, "data", "users", "files" & run, "public")
        Directory.CreateDirectory(Path.Combine(folder, "pics"))
        ' The folder tree lists pics with a URL-encoded backslash path (%5c) and child="0", since
        ' the folder is empty.
        Assert.Contains("<item id=""%5cpics"" text=""pics"" child=""0""", c.GetStringAsync("secure/serverFiles/getFolderChildren.aspx?id=1").Result)
        ' 写文章页的“插入服务器上的文件”窗口所开的网址
        Dim editor As New Uri(New Uri(Site.BaseUrl), "cms/admin/editonline.aspx")
        ' The dialog's address is taken from the url:"..." setting in the editor page's script and
        ' resolved relative to the editor page.
        Dim url = New Uri(editor, Text.RegularExpressions.Regex.Match(c.GetStringAsync(editor).Result, "url:""([^""]*)""").Groups(1).Value).PathAndQuery
        ' The uploaded file a.txt holds the single byte 65. The page then links it under the
        ' user's public folder, and fetching it returns "A".
        Dim html = Site.Html(Site.PostForm(c, url, Site.Fields("", "btn_upload", "x"), New Site.Upload With {.field = "FileUpload1", .name = "a.txt", .data = {65}}))
        Assert.Contains("href='/data/users/files" & run & "/public/a.txt'", html)
        Assert.Equal("A", c.GetStringAsync("data/users/files" & run & "/public/a.txt").Result)
        ' Renaming takes the current name in tb_data and the new name in tb_newFileName.
        html = Site.Html(Site.PostBack(c, url, html, Site.Fields("", "tb_data", "a.txt", "tb_newFileName", "b.txt", "btn_reName", "改名")))
        Assert.Contains("href='/data/users/files" & run & "/public/b.txt'", html)
        Site.PostBack(c, url, html, Site.Fields("", "tb_data", "b.txt", "deleteFilesButton", "删除"))
        Assert.False(File.Exists(Path.Combine(folder, "b.txt")))
        ' 网址中的文件夹名作为文字显示
        Assert.Contains("文件夹：\x&lt;1</h3>", c.GetStringAsync("secure/serverFiles/getFiles.aspx?path=%5Cx%3C1").Result)
    End Sub

    <Fact>
    Public Sub ZipUnpacksIntoTheTempFolderOfTheUser()
        ' The archive is opened with leaveOpen True so that the MemoryStream can still be read by
        ' ToArray after the archive is disposed.
        Dim c = Client("zip"), zip As New MemoryStream()
        ' The Using block disposes the writer before the archive, so the entry's content is
        ' flushed before the archive is finalized into the stream.
        Using a As New Compression.ZipArchive(zip, Compression.ZipArchiveMode.Create, True), w As New StreamWriter(a.CreateEntry("dir/b.txt").Open())
            w.Write("zip" & run)
        End Using
        ' A successful upload redirects to the user's temp-file list.
        Dim r = Site.PostForm(c, "secure/multimedia/uploadzip.aspx", Site.Fields("", "Button1", "x"), New Site.Upload With {.field = "Fpath", .name = "a.zip", .data = zip.ToArray()})
        Assert.Equal("/secure/multimedia/mytempfile.aspx", r.Headers.Location.OriginalString)
        ' The link next to the entry dir/b.txt must serve the text that was zipped.
        Dim link = Text.RegularExpressions.Regex.Match(c.GetStringAsync(r.Headers.Location).Result, "<a href='([^']*)'[^>]*>dir/b.txt</a>").Groups(1).Value
        Assert.Equal("zip" & run, c.GetStringAsync(link).Result)
    End Sub

    ''' <summary>Web.config 改过后站点重启：等它再应答 url（最多约十秒），返回该页面。</summary>
    Private Shared Function AfterRestart(ByVal c As Http.HttpClient, ByVal url As String) As String
        ' The loop makes up to 50 tries 200 ms apart, about ten seconds in all, and returns
        ' Nothing if the page never answers OK.
        For i As Integer = 1 To 50
            Threading.Thread.Sleep(200)
            Dim r = c.GetAsync(url).Result
            If r.StatusCode = HttpStatusCode.OK Then Return Site.Html(r)
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub AdminSavesTheKeyPortAndTheRestOfWebConfigStays()
        ' The original bytes are kept so that Finally can restore the file even if an assertion
        ' fails.
        Dim config = Path.Combine(web, "Web.config"), before = File.ReadAllBytes(config)
        Dim admin = Site.LoggedOn("system", "system"), url = "secure/onlysystem/config.aspx"
        Try
            Site.PostForm(admin, url, Site.Fields(M, "TB_port", "8421", "Btn_saveLockPort", "x"))
            ' The file must be unchanged except that the empty appSettings element now holds the
            ' port key. This expects the original file to contain <appSettings /> exactly.
            Dim expected = Text.Encoding.UTF8.GetString(before).Replace("<appSettings />", "<appSettings><add key=""uKeyPort"" value=""8421"" /></appSettings>")
            Assert.Equal(expected, Text.Encoding.UTF8.GetString(File.ReadAllBytes(config)))
            ' Saving Web.config restarts the site, so the page is read again only after the site
            ' answers.
            Assert.Contains("value=""8421""", AfterRestart(admin, url))
        Finally
            ' Restoring Web.config restarts the site again. Waiting afterwards means later tests
            ' find it running.
            File.WriteAllBytes(config, before)
            AfterRestart(admin, url)
        End Try
    End Sub
End Class
