<%@ Page Language="C#" MasterPageFile="~/Page.Master" Inherits="WebExam.Web.secure_restNewPwd" Title="设置新密码" %>
<asp:Content ContentPlaceHolderID="mainCopy" runat="server">
    <h2>设置新密码</h2>
    <p>用户名：<asp:Label ID="L_userId" runat="server" /></p>
    <p>新密码：<asp:TextBox ID="TB_password" runat="server" TextMode="Password" />
        <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="TB_password" ErrorMessage="请输入新密码" /></p>
    <p>确认密码：<asp:TextBox ID="TB_password_cf" runat="server" TextMode="Password" />
        <asp:RequiredFieldValidator ID="RequiredFieldValidator4" runat="server" ControlToValidate="TB_password_cf" ErrorMessage="请再输入一次" />
        <asp:CompareValidator ID="CompareValidator1" runat="server" ControlToValidate="TB_password_cf" ControlToCompare="TB_password" ErrorMessage="两次输入的密码不一致" /></p>
    <p><asp:Label ID="L_msg" runat="server" /></p>
    <p><asp:Button ID="Btn_save" runat="server" Text="保存" /></p>
</asp:Content>
