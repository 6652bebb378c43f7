<%@ Page Language="C#" MasterPageFile="~/Page.Master" Inherits="WebExam.Web.SubjectTreePage" Title="科目管理" %>
<asp:Content ContentPlaceHolderID="mainCopy" runat="server">
    <h2>科目管理</h2>
    <div style="float:left; width:240px">
        <asp:TreeView ID="subTree" runat="server" OnTreeNodePopulate="PopulateNode" ExpandDepth="0">
            <SelectedNodeStyle Font-Bold="true" />
        </asp:TreeView>
    </div>
    <asp:Panel ID="Panel2" runat="server" Visible="false" style="margin-left:260px">
        <p>科目名称：<asp:TextBox ID="TB_partName" runat="server" />
            <asp:RequiredFieldValidator ID="RequiredFieldValidator2" runat="server" ControlToValidate="TB_partName" ValidationGroup="name" ErrorMessage="请输入科目名称" />
            <asp:Button ID="Btn_save" runat="server" Text="改名" ValidationGroup="name" /></p>
        <p>次序：<asp:ImageButton ID="Im_top" runat="server" ImageUrl="~/images/top.svg" AlternateText="移到最前" CausesValidation="false" />
            <asp:ImageButton ID="UpImageButton" runat="server" ImageUrl="~/images/up.svg" AlternateText="上移" CausesValidation="false" />
            <asp:ImageButton ID="Im_down" runat="server" ImageUrl="~/images/down.svg" AlternateText="下移" CausesValidation="false" />
            <asp:ImageButton ID="Im_bottom" runat="server" ImageUrl="~/images/bottom.svg" AlternateText="移到最后" CausesValidation="false" /></p>
        <p><asp:HyperLink ID="HL_testadmin" runat="server" Text="题库管理员" />
            <asp:Button ID="BtnDelPart" runat="server" Text="删除科目" CausesValidation="false" OnClientClick="return confirmdel();" /></p>
        <p>新的下级科目：<asp:TextBox ID="newChild" runat="server" />
            <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="newChild" ValidationGroup="add" ErrorMessage="请输入科目名称" />
            <asp:Button ID="BtnAdd" runat="server" Text="添加" ValidationGroup="add" /></p>
    </asp:Panel>
</asp:Content>
