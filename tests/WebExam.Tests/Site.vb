Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions

''' <summary>
''' 测试所用的站点地址（README 的启动命令在 127.0.0.1:8080 上启动站点）与表单提交。
''' </summary>
Public Module Site
    Public ReadOnly BaseUrl As String = If(Environment.GetEnvironmentVariable("WEBEXAM_URL"), "http://127.0.0.1:8080/")

    ''' <summary>站点数据库（scripts/start 建立）。</summary>
    Public Const DbConnection As String = "Server=127.0.0.1;Port=13306;Database=webexam;User ID=webexam;Password=webexam;CharSet=utf8mb4"

    ''' <summary>新的客户端，Cookie 存在 jar 中（不给时新建），不自动跳转。</summary>
    Public Function NewClient(Optional ByVal jar As CookieContainer = Nothing) As HttpClient
        Dim handler As New HttpClientHandler With {.CookieContainer = If(jar, New CookieContainer()), .AllowAutoRedirect = False}
        Return New HttpClient(handler) With {.BaseAddress = New Uri(BaseUrl)}
    End Function

    ''' <summary>打开页面，带上其 __VIEWSTATE 等隐藏字段和 fields 提交表单。</summary>
    Public Function PostForm(ByVal client As HttpClient, ByVal url As String, ByVal fields As Dictionary(Of String, String)) As HttpResponseMessage
        Dim html As String = client.GetStringAsync(url).Result
        Dim form As New Dictionary(Of String, String)
        For Each m As Match In Regex.Matches(html, "<input type=""hidden"" name=""(__[A-Z]+)"" id=""[^""]*"" value=""([^""]*)""")
            form(m.Groups(1).Value) = WebUtility.HtmlDecode(m.Groups(2).Value)
        Next
        For Each f In fields
            form(f.Key) = f.Value
        Next
        Return client.PostAsync(url, New FormUrlEncodedContent(form)).Result
    End Function

    ''' <summary>执行测试自己的 SQL（准备数据）。</summary>
    Public Sub Sql(ByVal text As String, ByVal ParamArray args As Object())
        Using conn As New MySqlConnector.MySqlConnection(DbConnection)
            conn.Open()
            Dim cmd As New MySqlConnector.MySqlCommand(text, conn)
            For i As Integer = 0 To args.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, args(i))
            Next
            cmd.ExecuteNonQuery()
        End Using
    End Sub
End Module
