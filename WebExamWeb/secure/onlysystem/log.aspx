<%@ Page Language="C#" Inherits="WebExam.Web.secure_onlysystem_log" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>系统日志</title>
    <link href="/css/site.css" rel="stylesheet" type="text/css" />
</head>
<body>
    <form id="form1" runat="server">
        <h2>系统日志</h2>
        <p>在线用户：<asp:Literal ID="Literal2" runat="server" /></p>
        <p>删除此日期以前的日志：<asp:TextBox ID="TB_start" runat="server" />
            <asp:Button ID="Button1" runat="server" Text="删除" OnClientClick="return confirm('确定要删除这些日志吗？');" /></p>
        <asp:GridView ID="GridView1" runat="server" AutoGenerateColumns="false">
            <Columns>
                <asp:BoundField DataField="logTime" HeaderText="时间" DataFormatString="{0:yyyy-MM-dd HH:mm:ss}" />
                <asp:BoundField DataField="userId" HeaderText="用户" />
                <asp:BoundField DataField="ip" HeaderText="IP" />
                <asp:TemplateField HeaderText="内容"><ItemTemplate><pre><%# HttpUtility.HtmlEncode(Eval("message")) %></pre></ItemTemplate></asp:TemplateField>
            </Columns>
        </asp:GridView>
        <p><asp:LinkButton ID="LB_pre" runat="server" Text="较新的" /> <asp:LinkButton ID="LB_next" runat="server" Text="较早的" /></p>
    </form>
</body>
</html>
