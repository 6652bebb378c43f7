<%@ Page Language="C#" MasterPageFile="~/Frame.Master" Inherits="WebExam.Web.department_manage_userLIst" Title="部门用户" %>
<asp:Content ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server" />
    <telerik:RadWindowManager ID="RadWindowManager1" runat="server" />
    <script type="text/javascript">
        // 勾选的用户写入“用户名”框（逗号分开）。
        function pickUsers() {
            var ids = [];
            var boxes = document.getElementsByName('pickUser');
            for (var i = 0; i < boxes.length; i++) if (boxes[i].checked) ids.push(boxes[i].value);
            document.getElementById('TB_importUser').value = ids.join(',');
        }
        // 重置密码：新密码随表单以 newPwd 提交。
        function askNewPwd() {
            var p = prompt('新密码：', '');
            if (!p) return false;
            document.getElementById('newPwd').value = p;
            return true;
        }
    </script>
    <h2>部门用户</h2>
    <asp:GridView ID="GV_userlist" runat="server" AutoGenerateColumns="false">
        <Columns>
            <asp:TemplateField><ItemTemplate><input type="checkbox" name="pickUser" value='<%# Eval("userId") %>' onclick="pickUsers()" /></ItemTemplate></asp:TemplateField>
            <asp:TemplateField HeaderText="用户名"><ItemTemplate><a href="#" onclick="radopen('../userinfo.aspx?userid=<%# Eval("userId") %>', 'info'); return false;"><%# Eval("userId") %></a></ItemTemplate></asp:TemplateField>
            <asp:BoundField DataField="userName" HeaderText="姓名" ReadOnly="true" />
            <asp:BoundField DataField="email" HeaderText="电子邮件" ReadOnly="true" />
            <asp:BoundField DataField="lifeToDate" HeaderText="有效期至" ReadOnly="true" DataFormatString="{0:yyyy-MM-dd}" />
            <asp:CheckBoxField DataField="lockedExamState" HeaderText="锁定" ReadOnly="true" />
            <asp:TemplateField><ItemTemplate>
                <a href="#" onclick="radopen('../../secure/edituserinfo.aspx?userid=<%# Eval("userId") %>', 'edit'); return false;">修改</a>
                <a href="#" onclick="radopen('manageUserRole.aspx?userid=<%# Eval("userId") %>', 'roles'); return false;">角色</a>
            </ItemTemplate></asp:TemplateField>
            <asp:CommandField ShowEditButton="true" EditText="展开" CancelText="收起" UpdateText="" ValidationGroup="rows" />
        </Columns>
    </asp:GridView>
    <we:PageNumbersPager ID="PageNumbersPager1" runat="server" />
    <p>用户名（逗号分开）：<asp:TextBox ID="TB_importUser" runat="server" ClientIDMode="Static" Columns="50" />
        <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="TB_importUser" ErrorMessage="请输入用户名" />
        <ajaxToolkit:ValidatorCalloutExtender ID="ValidatorCalloutExtender1" runat="server" TargetControlID="RequiredFieldValidator1" />
        <input type="hidden" id="newPwd" name="newPwd" /></p>
    <p><asp:Button ID="Btn_importUser" runat="server" Text="移入本部门" />
        <asp:Button ID="Btn_del" runat="server" Text="删除" OnClientClick="return confirmdel();" />
        <asp:Button ID="Btn_resetPwd" runat="server" Text="重置密码" OnClientClick="return askNewPwd();" />
        <asp:Button ID="Btn_UnlockUser" runat="server" Text="解除锁定" />
        <asp:Button ID="btnInfo" runat="server" Text="设置有效期" OnClientClick="document.getElementById('expPanel').style.display='block'; return false;" CausesValidation="false" /></p>
    <div id="expPanel" style="display:none">
        <p><asp:RadioButton ID="R_long" runat="server" GroupName="exp" Text="长期有效" Checked="true" />
            <asp:RadioButton ID="R_add" runat="server" GroupName="exp" Text="有效期至" />
            <asp:TextBox ID="TB_exp" runat="server" />（年-月-日）
            <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender1" runat="server" TargetControlID="TB_exp" MaskType="Date" /></p>
        <p><asp:Button ID="Btn_changeExp" runat="server" Text="确定" />
            <asp:LinkButton ID="btnClose" runat="server" Text="关闭" CausesValidation="false" OnClientClick="document.getElementById('expPanel').style.display='none'; return false;" /></p>
        <ajaxToolkit:AnimationExtender ID="OpenAnimation" runat="server" TargetControlID="btnInfo" />
        <ajaxToolkit:AnimationExtender ID="CloseAnimation" runat="server" TargetControlID="btnClose" />
    </div>
</asp:Content>
