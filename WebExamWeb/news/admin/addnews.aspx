<%@ Page Language="C#" MasterPageFile="~/Page.Master" Inherits="WebExam.Web.addnews" Title="发布新闻" ValidateRequest="false" %>
<asp:Content ContentPlaceHolderID="mainCopy" runat="server">
    <h2>发布新闻</h2>
    <p>标题：<asp:TextBox ID="newstitle" runat="server" Columns="60" />
        <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="newstitle" ErrorMessage="请输入标题" /></p>
    <p>正文（HTML）：<asp:RequiredFieldValidator ID="RequiredFieldValidator2" runat="server" ControlToValidate="newscontent" ErrorMessage="请输入正文" /><br />
        <asp:TextBox ID="newscontent" runat="server" TextMode="MultiLine" Rows="20" Columns="80" /></p>
    <p><asp:Button ID="Btnadd" runat="server" Text="保存" /> <a href="mynews.aspx">我的新闻</a></p>
</asp:Content>
