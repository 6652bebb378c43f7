<%@ Page Language="C#" MasterPageFile="~/Frame.Master" Inherits="WebExam.Web.department_manage_D" Title="角色成员" %>
<asp:Content ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <h2>担任此角色的用户</h2>
    <asp:Repeater ID="Repeater1" runat="server">
        <HeaderTemplate><ul></HeaderTemplate>
        <ItemTemplate><li><label><input type="checkbox" name="tb_selectUser" value='<%# Eval("userId") %>' /> <%# Eval("userId") %></label></li></ItemTemplate>
        <FooterTemplate></ul></FooterTemplate>
    </asp:Repeater>
    <p><asp:Button ID="btn_del" runat="server" Text="去掉选中的用户" CausesValidation="false" OnClientClick="return confirmdel();" /></p>
    <p>添加用户（逗号分开）：<asp:TextBox ID="TB_user" runat="server" />
        <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="TB_user" ErrorMessage="请输入用户名" />
        <asp:Button ID="Btn_addUsers" runat="server" Text="添加" /></p>
</asp:Content>
