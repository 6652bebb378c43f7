<%@ Page Language="C#" Inherits="WebExam.Web.xgmm" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>修改密码 - 网络考试系统</title>
    <link href="/css/site.css" rel="stylesheet" type="text/css" />
</head>
<body>
    <form id="form1" runat="server">
        <h2>修改密码</h2>
        <p>用户名：<asp:Label ID="L_userId" runat="server" /></p>
        <p>原密码：<asp:TextBox ID="TB_pwd" runat="server" TextMode="Password" />
            <asp:RequiredFieldValidator ID="RequiredFieldValidator20" runat="server" ControlToValidate="TB_pwd" ValidationGroup="pwd" ErrorMessage="请输入原密码" /></p>
        <p>新密码：<asp:TextBox ID="TB_password" runat="server" TextMode="Password" />
            <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="TB_password" ValidationGroup="pwd" ErrorMessage="请输入新密码" /></p>
        <p>确认密码：<asp:TextBox ID="TB_password_cf" runat="server" TextMode="Password" />
            <asp:RequiredFieldValidator ID="RequiredFieldValidator4" runat="server" ControlToValidate="TB_password_cf" ValidationGroup="pwd" ErrorMessage="请再输入一次" />
            <asp:CompareValidator ID="CompareValidator1" runat="server" ControlToValidate="TB_password_cf" ControlToCompare="TB_password" ValidationGroup="pwd" ErrorMessage="两次输入的密码不一致" /></p>
        <p><asp:Button ID="Btn_save" runat="server" Text="修改密码" ValidationGroup="pwd" />
            <asp:Label ID="L_msg" runat="server" /></p>
        <h2>修改密码问题</h2>
        <p>密码：<asp:TextBox ID="TB_pwd2" runat="server" TextMode="Password" />
            <asp:RequiredFieldValidator ID="RequiredFieldValidator2" runat="server" ControlToValidate="TB_pwd2" ValidationGroup="answer" ErrorMessage="请输入密码" /></p>
        <p>密码问题：<input id="TB_question" type="text" runat="server" />
            <asp:RequiredFieldValidator ID="RequiredFieldValidator3" runat="server" ControlToValidate="TB_question" ValidationGroup="answer" ErrorMessage="请输入问题" /></p>
        <p>答案：<input id="TB_answer" type="text" runat="server" />
            <asp:RequiredFieldValidator ID="RequiredFieldValidator5" runat="server" ControlToValidate="TB_answer" ValidationGroup="answer" ErrorMessage="请输入答案" /></p>
        <p><asp:Button ID="Btn_saveAnswer" runat="server" Text="保存" ValidationGroup="answer" />
            <asp:Label ID="L_msg2" runat="server" /></p>
    </form>
</body>
</html>
