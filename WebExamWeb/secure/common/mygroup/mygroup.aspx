<%@ Page Language="C#" MasterPageFile="~/Page.Master" Inherits="WebExam.Web.common_mygroup_mygroup" Title="我的用户组" %>
<asp:Content ContentPlaceHolderID="mainCopy" runat="server">
    <h2>我的用户组</h2>
    <asp:GridView ID="GridView1" runat="server" AutoGenerateColumns="false" DataKeyNames="groupId">
        <Columns>
            <asp:BoundField DataField="groupId" HeaderText="组号" />
            <asp:BoundField DataField="members" HeaderText="成员" />
            <asp:ButtonField CommandName="del" Text="删除" />
        </Columns>
        <EmptyDataTemplate><p>还没有用户组。</p></EmptyDataTemplate>
    </asp:GridView>
    <p>新用户组，成员的用户名（以逗号分隔）：<asp:TextBox ID="TB_users" runat="server" Columns="60" />
        <asp:RequiredFieldValidator ID="RFV_users" runat="server" ControlToValidate="TB_users" ErrorMessage="*" Display="Dynamic" />
        <asp:Button ID="Btn_add" runat="server" Text="建立" /> <asp:Label ID="L_msg" runat="server" ForeColor="Red" EnableViewState="false" /></p>
    <p>在考试的考生名单中填入组号，可把组的成员加为考生。</p>
</asp:Content>
