<%@ Page Language="C#" Inherits="WebExam.Web.selfreg" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>自助注册 - 网络考试系统</title>
    <link href="/css/site.css" rel="stylesheet" type="text/css" />
</head>
<body>
    <form id="form1" runat="server">
        <h2>选择要注册的部门</h2>
        <asp:Repeater ID="R_departList" runat="server">
            <HeaderTemplate><ul></HeaderTemplate>
            <ItemTemplate><li><a href='newUser.aspx?partId=<%# Eval("id") %>'><%# Eval("aliasName") %></a></li></ItemTemplate>
            <FooterTemplate></ul></FooterTemplate>
        </asp:Repeater>
        <we:PageNumbersPager ID="PageNumbersPager1" runat="server" />
    </form>
</body>
</html>
