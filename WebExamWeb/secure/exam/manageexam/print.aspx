<%@ Page Language="C#" Inherits="WebExam.Web.exam_manageexam_print" %>
<!DOCTYPE html>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>考生名单</title>
    <link href="/css/site.css" rel="stylesheet" type="text/css" />
</head>
<body>
    <h2><asp:Label ID="L_title" runat="server" /></h2>
    <p>考试编号：<asp:Label ID="L_examId" runat="server" /></p>
    <asp:DataGrid ID="DataGrid1" runat="server" AutoGenerateColumns="false">
        <Columns>
            <asp:BoundColumn DataField="userId" HeaderText="用户名" />
            <asp:BoundColumn DataField="userName" HeaderText="姓名" />
            <asp:BoundColumn DataField="departName" HeaderText="部门" />
            <asp:BoundColumn DataField="ip1" HeaderText="IP 从" />
            <asp:BoundColumn DataField="ip2" HeaderText="IP 到" />
            <asp:BoundColumn DataField="submitTime" HeaderText="交卷时间" DataFormatString="{0:yyyy-MM-dd HH:mm}" />
            <asp:BoundColumn DataField="score" HeaderText="成绩" />
        </Columns>
    </asp:DataGrid>
    <p><a href="javascript:window.print()">打印</a></p>
</body>
</html>
