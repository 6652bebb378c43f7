<%@ Page Language="C#" MasterPageFile="~/Frame.Master" Inherits="WebExam.Web.manageUserRole" Title="用户角色" %>
<asp:Content ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <h2>用户角色</h2>
    <asp:GridView ID="GV_roles" runat="server" AutoGenerateColumns="false">
        <Columns>
            <asp:TemplateField Visible="false"><ItemTemplate><asp:Label ID="L_roleData" runat="server" Text='<%# Eval("role") %>' /></ItemTemplate></asp:TemplateField>
            <asp:TemplateField Visible="false"><ItemTemplate><asp:Label ID="L_rangeData" runat="server" Text='<%# Eval("rangeId") %>' /></ItemTemplate></asp:TemplateField>
            <asp:TemplateField HeaderText="角色"><ItemTemplate><asp:Label ID="L_role" runat="server" /></ItemTemplate></asp:TemplateField>
            <asp:TemplateField HeaderText="范围"><ItemTemplate><asp:Label ID="L_range" runat="server" /></ItemTemplate></asp:TemplateField>

        </Columns>
    </asp:GridView>
</asp:Content>
