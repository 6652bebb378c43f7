Imports System.Net
Imports System.Net.Http

''' <summary>
''' 测试所用的站点地址（README 的启动命令在 127.0.0.1:8080 上启动站点）。
''' </summary>
Public Module Site
    Public ReadOnly BaseUrl As String = If(Environment.GetEnvironmentVariable("WEBEXAM_URL"), "http://127.0.0.1:8080/")

    ''' <summary>新的客户端，自带 Cookie，不自动跳转。</summary>
    Public Function NewClient() As HttpClient
        Dim handler As New HttpClientHandler With {.CookieContainer = New CookieContainer(), .AllowAutoRedirect = False}
        Return New HttpClient(handler) With {.BaseAddress = New Uri(BaseUrl)}
    End Function
End Module
