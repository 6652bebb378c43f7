<%@ Page Language="C#" MasterPageFile="~/Page.Master" Inherits="WebExam.Web.RecoverPasswd1" Title="回答密码问题" %>
<asp:Content ContentPlaceHolderID="mainCopy" runat="server">
    <h2>回答密码问题</h2>
    <p>用户名：<asp:Label ID="TB_userId" runat="server" /></p>
    <p>密码问题：<asp:Label ID="L_question" runat="server" /></p>
    <p>答案：<input id="TB_answer" type="text" runat="server" />
        <asp:RequiredFieldValidator ID="RequiredFieldValidator5" runat="server" ControlToValidate="TB_answer" ErrorMessage="请输入答案" /></p>
    <p><asp:Button ID="Btn_save" runat="server" Text="确定" /></p>
</asp:Content>
