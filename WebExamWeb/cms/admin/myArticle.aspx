<%@ Page Language="C#" MasterPageFile="~/Page.Master" Inherits="WebExam.Web.cms_admin_myArticle" Title="我的文章" %>
<asp:Content ContentPlaceHolderID="mainCopy" runat="server">
    <h2>我的文章</h2>
    <p>在<a href="editMyCatalog.aspx">我的栏目</a>中写新文章。</p>
    <asp:GridView ID="GridView1" runat="server" AutoGenerateColumns="false">
        <Columns>
            <asp:TemplateField><ItemTemplate><input type="checkbox" name="select" value='<%# Eval("contentId") %>' /></ItemTemplate></asp:TemplateField>
            <asp:TemplateField HeaderText="标题"><ItemTemplate><asp:HyperLink ID="HL_title" runat="server" Target="_blank" NavigateUrl='<%# "~/data/cms/" + Eval("contentId") + ".html" %>' Text='<%# Eval("subject") %>' /><asp:Label ID="L_status" runat="server" Text='<%# Eval("status") %>' Visible="false" /></ItemTemplate></asp:TemplateField>
            <asp:TemplateField HeaderText="状态"><ItemTemplate><asp:Image ID="I_status" runat="server" AlternateText='<%# new[] { "待审核", "未通过", "已发布" }[(int)Eval("status")] %>' /></ItemTemplate></asp:TemplateField>
            <asp:BoundField DataField="addTime" HeaderText="时间" DataFormatString="{0:yyyy-MM-dd HH:mm}" />
            <asp:TemplateField><ItemTemplate><a href='editonline.aspx?id=<%# Eval("contentId") %>'>修改</a></ItemTemplate></asp:TemplateField>
        </Columns>
    </asp:GridView>
    <we:PageNumbersPager ID="PageNumbersPager1" runat="server" />
    <p><asp:Button ID="Btn_Delete" runat="server" Text="删除" OnClientClick="return confirmdel();" /></p>
</asp:Content>
