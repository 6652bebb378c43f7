<%@ Page Language="C#" MasterPageFile="~/Page.Master" Inherits="WebExam.Web.Index" Title="首页" %>
<asp:Content ContentPlaceHolderID="mainCopy" runat="server">
    <h2>网络考试系统</h2>
    <p><a href="secure/logon.aspx">登录</a></p>
    <asp:Repeater ID="Repeater_news" runat="server">
        <HeaderTemplate><h3>新闻</h3><ul></HeaderTemplate>
        <ItemTemplate><li><a href='data/cms/<%# Eval("contentId") %>.html' target="_blank"><%# Eval("subject") %></a> <%# Eval("addTime", "{0:yyyy-MM-dd}") %></li></ItemTemplate>
        <FooterTemplate></ul></FooterTemplate>
    </asp:Repeater>
</asp:Content>
