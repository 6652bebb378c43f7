Imports System.Net
Imports System.Net.Http

''' <summary>安装、登录与退出（secure/logon.aspx、logout.aspx）。</summary>
<Collection("site database")>
Public Class LogonTests
    ''' <summary>
    ''' Install.aspx is requested once, before the first test of this class, so that the site
    ''' database is ready for the logons below.
    ''' </summary>
    Shared Sub New()
        Site.NewClient().GetStringAsync("Install.aspx").Wait()
    End Sub

    ''' <summary>
    ''' The form is posted as a click on the btn_logon image button: its .x and .y coordinate fields
    ''' are how the page recognises the press.
    ''' </summary>
    Private Shared Function Logon(ByVal client As HttpClient, ByVal userId As String, ByVal password As String) As HttpResponseMessage
        Return Site.PostForm(client, "secure/logon.aspx", New Dictionary(Of String, String) From {
            {"yhm", userId}, {"pwd", password}, {"btn_logon.x", "5"}, {"btn_logon.y", "5"}})
    End Function

    ''' <summary>
    ''' The cookie is looked up in the jar for the site's base address and URL-decoded. A missing
    ''' cookie gives Nothing, which the logout test relies on.
    ''' </summary>
    Private Shared Function Cookie(ByVal jar As CookieContainer, ByVal name As String) As String
        Dim c = jar.GetCookies(New Uri(Site.BaseUrl))(name)
        Return If(c Is Nothing, Nothing, WebUtility.UrlDecode(c.Value))
    End Function

    <Fact>
    Public Sub SystemLogsOnToTheStaffPage()
        Dim jar As New CookieContainer()
        Dim client = Site.NewClient(jar)
        Dim r = Logon(client, "system", "system")
        ' A successful logon answers with a 302 redirect rather than a page, and the staff account
        ' is sent to the assignment page.
        Assert.Equal(HttpStatusCode.Found, r.StatusCode)
        Assert.Equal("/secure/assignment.aspx", r.Headers.Location.OriginalString)
        Assert.NotEmpty(Cookie(jar, "WebExamAuth"))
        Assert.Equal("system", Cookie(jar, "user:id"))
        Assert.Equal("systemAdmin", Cookie(jar, "user:roles"))
        Assert.Contains("127.0.0.1", client.GetStringAsync("secure/assignment.aspx").Result)
    End Sub

    <Fact>
    Public Sub RefusedLogonsShowWhy()
        Assert.Contains("密码错误", Logon(Site.NewClient(), "system", "wrong").Content.ReadAsStringAsync().Result)
        Assert.Contains("用户不存在", Logon(Site.NewClient(), "nobody", "x").Content.ReadAsStringAsync().Result)
        ' REPLACE lets the test run again and again: the expired account is rewritten each time,
        ' with a lifeToDate one day in the past.
        Site.Sql("REPLACE INTO users (userId, password, lifeToDate) VALUES ('expired1', 'pw', NOW() - INTERVAL 1 DAY)")
        Assert.Contains("账号已过期", Logon(Site.NewClient(), "expired1", "pw").Content.ReadAsStringAsync().Result)
    End Sub

    <Fact>
    Public Sub StudentLandsOnEnterExam()
        Site.Sql("REPLACE INTO users (userId, password) VALUES ('student1', 'pw')")
        ' 密码只从提交的表单中取，网址中的密码不能登录
        Assert.Null(Site.NewClient().GetAsync("secure/logon.aspx?userid=student1&pwd=pw").Result.Headers.Location)
        ' This user was inserted with no roles, so it is sent to the exam entry page instead of
        ' the staff page.
        Dim r = Site.Logon(Site.NewClient(), "student1", "pw")
        Assert.Equal("/exam/enterexam.aspx", r.Headers.Location.OriginalString)
    End Sub

    <Fact>
    Public Sub LogoutClearsTheCookies()
        Dim jar As New CookieContainer()
        Dim client = Site.NewClient(jar)
        Logon(client, "system", "system")
        Assert.Equal("/default.htm", client.GetAsync("logout.aspx").Result.Headers.Location.OriginalString)
        Assert.Null(Cookie(jar, "WebExamAuth"))
        Assert.Null(Cookie(jar, "user:id"))
        ' After logout the protected page redirects to logon. StartsWith allows for a query string
        ' after the logon address.
        Dim r = client.GetAsync("secure/assignment.aspx").Result
        Assert.StartsWith("/secure/logon.aspx", r.Headers.Location.OriginalString)
    End Sub
End Class
