<%@ Page Language="C#" Inherits="WebExam.Web.department_userinfo" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>用户资料 - 网络考试系统</title>
    <link href="/css/site.css" rel="stylesheet" type="text/css" />
</head>
<body>
    <form id="Form1" runat="server">
        <h2>用户资料</h2>
        <p>用户名：<asp:Label ID="L_userId" runat="server" /></p>
        <p>姓名：<asp:TextBox ID="TB_userName" runat="server" ReadOnly="true" /></p>
        <p>性别：<asp:RadioButtonList ID="gender" runat="server" RepeatDirection="Horizontal" RepeatLayout="Flow" Enabled="false">
                <asp:ListItem Value="1" Text="男" />
                <asp:ListItem Value="0" Text="女" />
            </asp:RadioButtonList></p>
        <p>出生日期：<asp:TextBox ID="TB_birthday" runat="server" ReadOnly="true" /></p>
        <p>电子邮件：<asp:HyperLink ID="L_mail" runat="server" /></p>
        <p><asp:Label ID="L_msg" runat="server" /></p>
    </form>
</body>
</html>
