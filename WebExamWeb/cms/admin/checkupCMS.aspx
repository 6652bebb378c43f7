<%@ Page Language="C#" MasterPageFile="~/Frame.Master" Inherits="WebExam.Web.cms_admin_checkupCMS" Title="内容审核" %>
<asp:Content ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <h2>内容审核</h2>
    <asp:GridView ID="GridView1" runat="server" AutoGenerateColumns="false">
        <Columns>
            <asp:TemplateField><ItemTemplate><input type="checkbox" name="select" value='<%# Eval("contentId") %>' /></ItemTemplate></asp:TemplateField>
            <asp:TemplateField HeaderText="标题"><ItemTemplate><asp:HyperLink ID="HL_title" runat="server" Target="_blank" NavigateUrl='<%# Eval("link") as string ?? "~/data/cms/" + Eval("contentId") + ".html" %>' Text='<%# Eval("subject") %>' /><asp:Label ID="L_status" runat="server" Text='<%# Eval("status") %>' Visible="false" /></ItemTemplate></asp:TemplateField>
            <asp:TemplateField HeaderText="状态"><ItemTemplate><asp:Image ID="I_status" runat="server" AlternateText='<%# new[] { "待审核", "未通过", "已发布" }[(int)Eval("status")] %>' /></ItemTemplate></asp:TemplateField>
            <asp:BoundField DataField="userId" HeaderText="作者" />
            <asp:BoundField DataField="addTime" HeaderText="时间" DataFormatString="{0:yyyy-MM-dd HH:mm}" />
        </Columns>
    </asp:GridView>
    <we:PageNumbersPager ID="PageNumbersPager1" runat="server" />
    <p><asp:Button ID="Btn_allow" runat="server" Text="通过" /> <asp:Button ID="Btn_Deny" runat="server" Text="不通过" />
        <asp:Button ID="Btn_Delete" runat="server" Text="删除" OnClientClick="return confirmdel();" /></p>
</asp:Content>
