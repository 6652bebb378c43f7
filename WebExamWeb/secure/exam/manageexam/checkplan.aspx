<%@ Page Language="C#" Inherits="WebExam.Web.checkplan" %>
<!DOCTYPE html>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>阅卷进度</title>
    <link href="/css/site.css" rel="stylesheet" type="text/css" />
</head>
<body>
    <form id="form1" runat="server">
    <h2>阅卷进度</h2>
    <p>考生：<asp:Label ID="lbtotal" runat="server" /> 人，已交卷：<asp:Label ID="lblpaper" runat="server" /> 份</p>
    <p><asp:Button ID="endcheck" runat="server" /></p>
    <p><a href="endexam.aspx">已结束的考试</a></p>
    </form>
</body>
</html>
