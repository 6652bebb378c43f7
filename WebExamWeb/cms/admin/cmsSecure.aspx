<%@ Page Language="C#" MasterPageFile="~/Frame.Master" Inherits="WebExam.Web.cms_admin_cmsSecure" Title="内容审核" %>
<asp:Content ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <h2>内容审核</h2>
    <p><asp:RadioButton ID="RB_direct" runat="server" GroupName="secure" Text="直接发布" /></p>
    <p><asp:RadioButton ID="RB_checkup" runat="server" GroupName="secure" Text="审核后发布" /></p>
    <p><asp:Button ID="Btn_ok" runat="server" Text="确定" /></p>
</asp:Content>
