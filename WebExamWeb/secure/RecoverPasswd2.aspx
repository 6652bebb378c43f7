<%@ Page Language="C#" MasterPageFile="~/Page.Master" Inherits="WebExam.Web.secure_RecoverPasswd2" Title="通过电子邮件找回密码" %>
<asp:Content ContentPlaceHolderID="mainCopy" runat="server">
    <h2>通过电子邮件找回密码</h2>
    <p>用户名：<asp:Label ID="TB_userId" runat="server" /></p>
    <p>注册时的电子邮件：<asp:TextBox ID="TB_email" runat="server" />
        <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="TB_email" ErrorMessage="请输入电子邮件" />
        <asp:RegularExpressionValidator ID="RegularExpressionValidator1" runat="server" ControlToValidate="TB_email" ValidationExpression="\w+([-+.']\w+)*@\w+([-.]\w+)*\.\w+([-.]\w+)*" ErrorMessage="电子邮件格式不正确" /></p>
    <p><asp:Button ID="BtnFind2" runat="server" Text="发送" /></p>
</asp:Content>
