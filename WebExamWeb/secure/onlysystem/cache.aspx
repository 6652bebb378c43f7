<%@ Page Language="C#" MasterPageFile="~/Page.Master" Inherits="WebExam.Web.secure_onlysystem_cache" Title="树菜单缓存" %>
<asp:Content ContentPlaceHolderID="mainCopy" runat="server">
    <h2>树菜单缓存</h2>
    <p>科目树或部门树的菜单显示不对时，清除其缓存文件，下次打开时重新生成。</p>
    <p><asp:Button ID="Btn_delSubject" runat="server" Text="清除科目树缓存" />
        <asp:Button ID="Btn_delDepart" runat="server" Text="清除部门树缓存" /></p>
</asp:Content>
