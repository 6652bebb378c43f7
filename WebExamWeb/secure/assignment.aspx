<%@ Page Language="C#" Inherits="WebExam.Web.assignment" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>我的工作 - 网络考试系统</title>
    <link href="/css/site.css" rel="stylesheet" type="text/css" />
</head>
<body>
    <form id="form1" runat="server">
        <h2>我的工作</h2>
        <asp:Repeater ID="Repeater_msg" runat="server" />
        <asp:Repeater ID="Repeater_check" runat="server">
            <HeaderTemplate><h3>阅卷任务</h3><ul></HeaderTemplate>
            <ItemTemplate><li><a href="exam/overArtificial/checkpaper.aspx?id=<%# Eval("examId") %>">考试 <%# Eval("examId") %></a></li></ItemTemplate>
            <FooterTemplate></ul></FooterTemplate>
        </asp:Repeater>
        <p>您的 IP 地址：<asp:Label ID="LL_ip" runat="server" /></p>
        <p><a href="../framesPage.aspx" target="_top">进入系统</a> | <a href="../logout.aspx" target="_top">退出</a></p>
    </form>
</body>
</html>
