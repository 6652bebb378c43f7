Imports System.Xml.Linq

''' <summary>站点已启动：服务器时钟与关于页（版本号）。</summary>
Public Class HostTests
    <Fact>
    Public Sub ServerTimeGivesLocalTicksOfNow()
        Dim xml = Site.NewClient().GetStringAsync("servertime.aspx").Result
        Dim root = XDocument.Parse(xml).Root
        Assert.Equal("ServerTime", root.Name.LocalName)
        ' The body is read as a tick count and must fall within one minute either side of the
        ' test's own local now, so the server's clock and the test's clock must agree closely.
        Assert.InRange(CLng(root.Value), DateTime.Now.AddMinutes(-1).Ticks, DateTime.Now.AddMinutes(1).Ticks)
    End Sub

    <Fact>
    Public Sub ReadmeShowsTheVersion()
        Dim html = Site.NewClient().GetStringAsync("readme.htm").Result
        ' The version text must sit directly inside the Lblver span, with nothing around it.
        Assert.Contains("<span id=""Lblver"">" & Global.WebExam.Application.VersionStr() & "</span>", html)
    End Sub
End Class
