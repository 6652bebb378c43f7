<%@ Page Language="C#" MasterPageFile="~/Frame.Master" Inherits="WebExam.Web.storage_index" Title="题库用户" %>
<asp:Content ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <%-- 设计器中此控件名为 ScriptManager，但 Mono 的 Page 自有同名属性，该 ID 无法编译；代码不用这个字段。 --%>
    <asp:ScriptManager ID="ScriptManager1" runat="server" />
    <script type="text/javascript">
        function userInfo_onclick(userId) {
            window.open('../../department/userinfo.aspx?userid=' + encodeURIComponent(userId), 'info', 'width=480,height=360');
        }
    </script>
    <h2>题库用户</h2>
    <p><asp:RadioButton ID="RB_public" runat="server" GroupName="secure" AutoPostBack="true" Text="题库开放" />
        <asp:RadioButton ID="RB_secure" runat="server" GroupName="secure" AutoPostBack="true" Text="题库只对管理者和下列用户开放" /></p>
    <asp:Panel ID="Panel1" runat="server">
        <asp:GridView ID="GridView1" runat="server" AutoGenerateColumns="false">
            <Columns>
                <asp:TemplateField><ItemTemplate><input type="checkbox" name="select" value='<%# HttpUtility.HtmlAttributeEncode(Convert.ToString(Eval("userId"))) %>' /></ItemTemplate></asp:TemplateField>
                <asp:BoundField DataField="userId" HeaderText="用户名" />
                <asp:HyperLinkField Text="资料" />
            </Columns>
        </asp:GridView>
        <p><asp:Button ID="B_delete" runat="server" Text="删除选中的用户" CausesValidation="false" OnClientClick="return confirmdel();" /></p>
        <p>用户名：<asp:TextBox ID="TB_user" runat="server" />
            <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="TB_user" ErrorMessage="请输入用户名" />
            <ajaxToolkit:ValidatorCalloutExtender ID="ValidatorCalloutExtender1" runat="server" TargetControlID="RequiredFieldValidator1" />
            <asp:LinkButton ID="L_add" runat="server" Text="添加" /></p>
    </asp:Panel>
</asp:Content>
