<%@ Page Language="C#" MasterPageFile="~/Page.Master" Inherits="WebExam.Web.DepartmentManagePage" Title="部门管理" %>
<asp:Content ContentPlaceHolderID="mainCopy" runat="server">
    <script type="text/javascript">
        // 树中选中部门的编号：选中节点那一行的展开链接 TreeView_ToggleExpand(树, 节点序号, 部门编号, …) 的第三个参数。
        function selectedDepartId() {
            var a = document.querySelector('#departBox a.selectedDepart');
            if (!a) return '';
            var idx = a.id.replace(/^.*departTree_/, '').replace(/_txt$/, '');
            var m = new RegExp("'" + idx + "','([^']*)'").exec(a.parentNode.parentNode.innerHTML.replace(/&#39;/g, "'"));
            return m ? m[1] : '';
        }
    </script>
    <h2>部门管理</h2>
    <div id="departBox" style="float:left; width:240px">
        <asp:TreeView ID="departTree" runat="server" OnTreeNodePopulate="PopulateNode" ExpandDepth="0">
            <SelectedNodeStyle CssClass="selectedDepart" Font-Bold="true" />
        </asp:TreeView>
    </div>
    <asp:Panel ID="Panel2" runat="server" Visible="false" style="margin-left:260px">
        <p>部门名称：<asp:TextBox ID="TB_partName" runat="server" />
            <asp:RequiredFieldValidator ID="RequiredFieldValidator2" runat="server" ControlToValidate="TB_partName" ValidationGroup="name" ErrorMessage="请输入部门名称" />
            <asp:Button ID="Btn_save" runat="server" Text="改名" ValidationGroup="name" /></p>
        <p>次序：<asp:ImageButton ID="Im_top" runat="server" ImageUrl="~/images/top.svg" AlternateText="移到最前" CausesValidation="false" />
            <asp:ImageButton ID="Im_up" runat="server" ImageUrl="~/images/up.svg" AlternateText="上移" CausesValidation="false" />
            <asp:ImageButton ID="Im_down" runat="server" ImageUrl="~/images/down.svg" AlternateText="下移" CausesValidation="false" />
            <asp:ImageButton ID="Im_bottom" runat="server" ImageUrl="~/images/bottom.svg" AlternateText="移到最后" CausesValidation="false" /></p>
        <p><asp:LinkButton ID="LB_admList" runat="server" CausesValidation="false" Text="部门管理员"
            OnClientClick="window.open('D.aspx?role=2&id=' + selectedDepartId(), 'admList'); return false;" />
            <a href="#" onclick="window.open('userLIst.aspx?id=' + selectedDepartId(), 'userList'); return false;">部门用户</a>
            <a href="#" onclick="window.open('newUsers.aspx?partId=' + selectedDepartId(), 'newUsers'); return false;">批量添加用户</a>
            <a href="#" onclick="window.open('../../newUser.aspx?fromadmin=1&partId=' + selectedDepartId(), 'newUser'); return false;">添加用户</a></p>
        <p><asp:CheckBox ID="CB_selfReg" runat="server" Text="允许自行注册" onclick="document.getElementById('Panel1').style.display = this.checked ? 'block' : 'none';" /></p>
        <asp:Panel ID="Panel1" runat="server" ClientIDMode="Static">
            <p>注册账号的有效期：<asp:DropDownList ID="DDL_lifeDate" runat="server" onchange="document.getElementById('DDL_len').style.display = this.value == 'l' ? 'none' : 'block';">
                    <asp:ListItem Value="l" Text="长期" />
                    <asp:ListItem Value="y" Text="年" />
                    <asp:ListItem Value="m" Text="月" />
                    <asp:ListItem Value="d" Text="天" />
                </asp:DropDownList>
                <asp:DropDownList ID="DDL_len" runat="server" ClientIDMode="Static" /></p>
        </asp:Panel>
        <p>注册时显示的名称：<asp:TextBox ID="TB_Alias" runat="server" /></p>
        <p><asp:CheckBox ID="CB_selfModifyProfile" runat="server" Text="允许用户修改自己的资料" /></p>
        <p><asp:Button ID="Btn_save2" runat="server" Text="保存" CausesValidation="false" />
            <asp:Button ID="BtnDelPart" runat="server" Text="删除部门" CausesValidation="false" OnClientClick="return confirmdel();" /></p>
        <p>新的下级部门：<asp:TextBox ID="newChild" runat="server" />
            <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="newChild" ValidationGroup="add" ErrorMessage="请输入部门名称" />
            <asp:Button ID="BtnAdd" runat="server" Text="添加" ValidationGroup="add" /></p>
    </asp:Panel>
</asp:Content>
