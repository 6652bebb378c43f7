<%@ Page Language="C#" Inherits="WebExam.Web.secure_storage_testadmin" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>题库管理员</title>
    <link href="/css/site.css" rel="stylesheet" type="text/css" />
</head>
<body>
    <form id="form1" runat="server">
        <h2>题库管理员：<asp:Label ID="L_subjectName" runat="server" /></h2>
        <asp:GridView ID="GridView1" runat="server" AutoGenerateColumns="false">
            <Columns>
                <asp:BoundField DataField="userId" HeaderText="用户名" />
                <asp:HyperLinkField Text="资料" DataNavigateUrlFields="userId" DataNavigateUrlFormatString="~/department/userinfo.aspx?userid={0}" />
                <asp:CommandField ShowDeleteButton="true" DeleteText="删除" />
            </Columns>
        </asp:GridView>
        <p>用户名：<asp:TextBox ID="TB_User" runat="server" /> <asp:Button ID="Btn_add" runat="server" Text="添加" />
            <asp:Label ID="L_exMsg" runat="server" /></p>
    </form>
</body>
</html>
