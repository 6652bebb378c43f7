<%@ Page Language="C#" Inherits="WebExam.Web.logon" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>登录 - 网络考试系统</title>
    <link href="/css/site.css" rel="stylesheet" type="text/css" />
</head>
<body>
    <form id="Login" runat="server">
        <h2>网络考试系统 登录</h2>
        <p>用户名：<input id="yhm" type="text" runat="server" />
            <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="yhm" ErrorMessage="请输入用户名" /></p>
        <p>密　码：<input id="pwd" type="password" runat="server" />
            <asp:RequiredFieldValidator ID="RequiredFieldValidator2" runat="server" ControlToValidate="pwd" ErrorMessage="请输入密码" /></p>
        <p><input id="ck_remember" type="checkbox" runat="server" /> 记住我</p>
        <p><asp:ImageButton ID="btn_logon" runat="server" ImageUrl="~/images/logon.gif" AlternateText="登录" />
            <asp:Button ID="reset" runat="server" Text="重填" CausesValidation="false" OnClientClick="HTMLFormElement.prototype.reset.call(this.form);return false;" /></p>
        <p><asp:Label ID="MismatchLabel" runat="server" Visible="false" ForeColor="Red" /></p>
        <p><a href="RecoverPasswd.aspx">忘记密码</a></p>
        <asp:DataGrid ID="DataGrid1" runat="server" Visible="false" />
    </form>
</body>
</html>
