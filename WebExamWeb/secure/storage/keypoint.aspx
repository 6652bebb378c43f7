<%@ Page Language="C#" MasterPageFile="~/Frame.Master" Inherits="WebExam.Web.secure_storage_keypoint" Title="知识点" %>
<asp:Content ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <h2>知识点</h2>
    <asp:GridView ID="GridView1" runat="server" AutoGenerateColumns="false">
        <Columns>
            <asp:BoundField DataField="keyPointId" HeaderText="编号" ReadOnly="true" />
            <asp:BoundField DataField="keyPoint" HeaderText="知识点" />
            <asp:CommandField ShowEditButton="true" ShowDeleteButton="true" EditText="改名" UpdateText="保存" CancelText="取消" DeleteText="删除" CausesValidation="false" />
        </Columns>
    </asp:GridView>
    <p>新的知识点：<asp:TextBox ID="TB_new" runat="server" />
        <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="TB_new" ValidationGroup="add" ErrorMessage="请输入知识点" />
        <asp:Button ID="Btn_add" runat="server" Text="添加" ValidationGroup="add" /></p>
    <p><asp:CheckBox ID="CheckBox1" runat="server" Text="题库不开放（只对管理者和题库用户开放）" />
        <asp:CheckBox ID="CheckBox2" runat="server" Text="试卷不开放" />
        <asp:Button ID="Button1" runat="server" Text="保存" CausesValidation="false" /></p>
</asp:Content>
