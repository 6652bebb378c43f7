Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' 测试所用的站点地址（README 的启动命令在 127.0.0.1:8080 上启动站点）、表单提交、邮件与数据准备。
''' </summary>
Public Module Site
    ''' <summary>
    ''' The address may come from the WEBEXAM_URL environment variable. The default ends in a slash,
    ''' so relative paths such as "secure/logon.aspx" are resolved under it rather than replacing
    ''' its last segment.
    ''' </summary>
    Public ReadOnly BaseUrl As String = If(Environment.GetEnvironmentVariable("WEBEXAM_URL"), "http://127.0.0.1:8080/")

    ''' <summary>站点数据库（scripts/start 建立）。</summary>
    Public Const DbConnection As String = "Server=127.0.0.1;Port=13306;Database=webexam;User ID=webexam;Password=webexam;CharSet=utf8mb4"

    ''' <summary>新的客户端，Cookie 存在 jar 中（不给时新建），不自动跳转。</summary>
    Public Function NewClient(Optional ByVal jar As CookieContainer = Nothing) As HttpClient
        ' Redirects are not followed, so tests can read a 302's Location header themselves (see
        ' Landing and the cache test). Cookies go into the caller's jar when one is given, so the
        ' caller can inspect or edit them later.
        Dim handler As New HttpClientHandler With {.CookieContainer = If(jar, New CookieContainer()), .AllowAutoRedirect = False}
        ' With BaseAddress set, every request in the tests can pass a relative path.
        Return New HttpClient(handler) With {.BaseAddress = New Uri(BaseUrl)}
    End Function

    ''' <summary>用 client 登录：向 logon.aspx?userid= 提交表单字段 pwd，返回回应。</summary>
    Public Function Logon(ByVal client As HttpClient, ByVal userId As String, ByVal password As String) As HttpResponseMessage
        ' The user id travels escaped in the query string and the password in the form body as
        ' "pwd". The call blocks on .Result, and the response is returned without checking its
        ' status.
        Return client.PostAsync("secure/logon.aspx?userid=" & Uri.EscapeDataString(userId), New FormUrlEncodedContent(New Dictionary(Of String, String) From {{"pwd", password}})).Result
    End Function

    ''' <summary>以 userId 登录（Logon），返回带 Cookie 的客户端。</summary>
    Public Function LoggedOn(ByVal userId As String, ByVal password As String) As HttpClient
        Dim jar As New CookieContainer()
        Dim client As HttpClient = NewClient(jar)
        ' The logon response is not inspected here; a wrong password shows up only in later
        ' requests.
        Logon(client, userId, password)
        ' 学生的 user:roles 是“学生”：HttpClient 不在请求头中发送非 ASCII 字符，故编码后再发
        For Each c As Cookie In jar.GetCookies(New Uri(BaseUrl))
            ' Cookie values holding any character above code 127 are percent-escaped as UTF-8.
            ' Pure-ASCII values are left unchanged.
            If c.Value.Any(Function(ch) AscW(ch) > 127) Then c.Value = Uri.EscapeDataString(c.Value)
        Next
        Return client
    End Function

    ''' <summary>表单字段：prefix（母版中的名字前缀）加上成对的名字与值。</summary>
    Public Function Fields(ByVal prefix As String, ByVal ParamArray pairs As String()) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        ' Pairs are read two at a time, so an odd count throws on pairs(i + 1). A repeated name
        ' keeps its last value.
        For i As Integer = 0 To pairs.Length - 1 Step 2
            ' Names starting with "__" (such as __EVENTTARGET) get no prefix. For example,
            ' Fields("ctl00$mainCopy$", "newChild", "x", "__EVENTTARGET", "t") gives
            ' "ctl00$mainCopy$newChild" and "__EVENTTARGET".
            d(If(pairs(i).StartsWith("__"), "", prefix) & pairs(i)) = pairs(i + 1)
        Next
        Return d
    End Function

    ''' <summary>打开页面，带上其 __VIEWSTATE 等隐藏字段和 fields（及上传的文件 file）提交表单。</summary>
    Public Function PostForm(ByVal client As HttpClient, ByVal url As String, ByVal fields As Dictionary(Of String, String), Optional ByVal file As Upload = Nothing) As HttpResponseMessage
        ' This costs two requests: a GET that supplies the page's current hidden fields and
        ' values, then the postback built from that HTML.
        Return PostBack(client, url, client.GetStringAsync(url).Result, fields, file)
    End Function

    ''' <summary>随表单上传的文件：表单字段名、文件名、内容。</summary>
    Public Class Upload
        ''' <summary>
        ''' field is the form name of the file input, name is the file name sent, and data is the
        ''' raw content.
        ''' </summary>
        Public field, name As String, data As Byte()
    End Class

    ''' <summary>
    ''' 在上一次回应的页面 html 上回发：像浏览器那样带上表单现有的值（文本、隐藏字段、选中的单选与复选框、下拉框的选中项），再加上 fields；
    ''' 有 file 时以 multipart/form-data 提交。
    ''' </summary>
    Public Function PostBack(ByVal client As HttpClient, ByVal url As String, ByVal html As String, ByVal fields As Dictionary(Of String, String), Optional ByVal file As Upload = Nothing) As HttpResponseMessage
        Dim form As New Dictionary(Of String, String)
        ' Only tags written as "<input" followed by whitespace are read.
        For Each tag As Match In Regex.Matches(html, "<input\s[^>]*>")
            Dim a = Attributes(tag.Value)
            ' A missing type counts as "text", as in a browser.
            Dim type As String = If(a.ContainsKey("type"), a("type"), "text")
            ' Submit buttons, file inputs and unchecked boxes are left out, as if nothing had been
            ' clicked. The caller adds the clicked button's name and value through fields. Type
            ' values are compared case-sensitively, because Attributes lower-cases names only.
            If a.ContainsKey("name") AndAlso (type = "text" OrElse type = "hidden" OrElse type = "password" OrElse
                    ((type = "checkbox" OrElse type = "radio") AndAlso a.ContainsKey("checked"))) Then
                ' A checked checkbox without a value sends "on", as browsers do; other inputs
                ' without a value send "". A later input with the same name overwrites an earlier
                ' one.
                form(a("name")) = If(a.ContainsKey("value"), a("value"), If(type = "checkbox", "on", ""))
            End If
        Next
        ' A select is found only if its name is in double quotes. Singleline lets .*? span lines,
        ' and it stops at the first following </select>.
        For Each sel As Match In Regex.Matches(html, "<select\s[^>]*name=""([^""]*)""[^>]*>(.*?)</select>", RegexOptions.Singleline)
            Dim options = Regex.Matches(sel.Groups(2).Value, "<option\s[^>]*>").Cast(Of Match)().Select(Function(o) Attributes(o.Value)).ToList()
            ' The option marked selected wins; otherwise the first option is used, as a
            ' single-choice browser select would send. A select with no options sends nothing.
            Dim chosen = If(options.FirstOrDefault(Function(o) o.ContainsKey("selected")), options.FirstOrDefault())
            ' The chosen option must have a value attribute, or the lookup throws. The name is
            ' HTML-decoded here because this regex group is raw text, unlike Attributes' output.
            If chosen IsNot Nothing Then form(WebUtility.HtmlDecode(sel.Groups(1).Value)) = chosen("value")
        Next
        ' Caller fields are applied last, so they override anything read from the page, including
        ' hidden fields.
        For Each f In fields
            form(f.Key) = f.Value
        Next
        ' Without a file, the form is sent URL-encoded; otherwise every value becomes its own
        ' multipart text part.
        If file Is Nothing Then Return client.PostAsync(url, New FormUrlEncodedContent(form)).Result
        Dim body As New MultipartFormDataContent()
        For Each f In form
            body.Add(New StringContent(f.Value), """" & f.Key & """")
        Next
        ' The file part is added after all text parts.
        body.Add(New ByteArrayContent(file.data), """" & file.field & """", """" & file.name & """")
        Return client.PostAsync(url, body).Result
    End Function

    ''' <summary>
    ''' Scans a tag for word or hyphen tokens, each optionally followed by ="...". Names are
    ''' lower-cased and values HTML-decoded. Bare attributes map to "", so "&lt;input
    ''' type=""checkbox"" checked&gt;" gives input="", type="checkbox" and checked="". Only
    ''' double-quoted values are read.
    ''' </summary>
    Private Function Attributes(ByVal tag As String) As Dictionary(Of String, String)
        Dim a As New Dictionary(Of String, String)
        For Each m As Match In Regex.Matches(tag, "([\w-]+)(?:=""([^""]*)"")?")
            a(m.Groups(1).Value.ToLower()) = WebUtility.HtmlDecode(m.Groups(2).Value)
        Next
        Return a
    End Function

    ''' <summary>回应的正文。</summary>
    Public Function Html(ByVal r As HttpResponseMessage) As String
        ' Blocks until the whole body is read.
        Return r.Content.ReadAsStringAsync().Result
    End Function

    ''' <summary>等待 SMTP 服务器收下含 text 的邮件（.run/mail/new/ 中每封一个文件），返回连同解码后正文的全文。</summary>
    Public Function MailContaining(ByVal text As String) As String
        ' Three levels up from the test output folder, under .run/mail/new.
        Dim dir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", ".run", "mail", "new")
        ' Up to 50 rounds with a 100 ms pause between them, so the wait is about five seconds
        ' before giving up.
        For i As Integer = 1 To 50
            For Each f As String In Directory.GetFiles(dir)
                Dim raw As String = File.ReadAllText(f)
                Try
                    ' Text after the first blank line is treated as the body and decoded from
                    ' Base64 as UTF-8. The result is appended to the raw text, so text can match
                    ' either form. A body that is not Base64 raises FormatException, and the raw
                    ' text is used alone.
                    raw &= Encoding.UTF8.GetString(Convert.FromBase64String(Regex.Split(raw, "\r?\n\r?\n")(1)))
                Catch ex As FormatException
                End Try
                ' Returns the first file that contains text, in the order GetFiles lists them.
                If raw.Contains(text) Then Return raw
            Next
            Threading.Thread.Sleep(100)
        Next
        ' Nothing means no matching mail arrived within the wait.
        Return Nothing
    End Function

    ''' <summary>执行测试自己的 SQL（准备数据），返回第一个结果。</summary>
    Public Function Sql(ByVal text As String, ByVal ParamArray args As Object()) As Object
        ' Each call opens its own connection, which Using closes.
        Using conn As New MySqlConnector.MySqlConnection(DbConnection)
            conn.Open()
            Dim cmd As New MySqlConnector.MySqlCommand(text, conn)
            For i As Integer = 0 To args.Length - 1
                ' args bind by position to @p0, @p1 and so on. The SQL may use a parameter more
                ' than once, as RoleUser does with @p0.
                cmd.Parameters.AddWithValue("@p" & i, args(i))
            Next
            ' Returns the first column of the first row, or Nothing when there are no rows. For
            ' "INSERT ...; SELECT LAST_INSERT_ID()", the INSERT yields no result set, so the new
            ' id is what comes back.
            Return cmd.ExecuteScalar()
        End Using
    End Function
End Module
