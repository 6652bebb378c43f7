<%@ Page Language="C#" Inherits="WebExam.Web.RecoverPasswd" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>找回密码 - 网络考试系统</title>
    <link href="/css/site.css" rel="stylesheet" type="text/css" />
</head>
<body>
    <form id="form1" runat="server">
        <h2>找回密码</h2>
        <p>用户名：<asp:TextBox ID="TB_user" runat="server" />
            <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="TB_user" ErrorMessage="请输入用户名" /></p>
        <p><asp:Button ID="BtnFind1" runat="server" Text="回答密码问题" />
            <asp:Button ID="BtnFind2" runat="server" Text="通过电子邮件" /></p>
    </form>
</body>
</html>
