<%@ Page Language="C#" MasterPageFile="~/Page.Master" Inherits="WebExam.Web.news_admin_mynews" Title="我的新闻" %>
<asp:Content ContentPlaceHolderID="mainCopy" runat="server">
    <h2>我的新闻</h2>
    <p><a href="addnews.aspx">发布新闻</a></p>
    <asp:GridView ID="GridView1" runat="server" AutoGenerateColumns="false" DataKeyNames="contentId">
        <Columns>
            <asp:BoundField DataField="contentId" HeaderText="编号" />
            <asp:HyperLinkField DataTextField="subject" HeaderText="标题" DataNavigateUrlFields="contentId" DataNavigateUrlFormatString="~/data/cms/{0}.html" Target="_blank" />
            <asp:BoundField DataField="userId" HeaderText="作者" />
            <asp:BoundField DataField="addTime" HeaderText="时间" DataFormatString="{0:yyyy-MM-dd HH:mm}" />
            <asp:TemplateField HeaderText="状态"><ItemTemplate><%# new[] { "待审核", "未通过", "已发布" }[(int)Eval("status")] %></ItemTemplate></asp:TemplateField>
            <asp:HyperLinkField Text="修改" DataNavigateUrlFields="contentId" DataNavigateUrlFormatString="addnews.aspx?edit=1&id={0}" />
            <asp:CommandField ShowDeleteButton="true" DeleteText="删除" />
        </Columns>
    </asp:GridView>
    <we:PageNumbersPager ID="PageNumbersPager1" runat="server" />
</asp:Content>
