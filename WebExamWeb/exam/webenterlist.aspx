<%@ Page Language="C#" Inherits="WebExam.Web.webenterlist" %>
<!DOCTYPE html>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>报名参加考试</title>
    <link href="/css/site.css" rel="stylesheet" type="text/css" />
</head>
<body>
    <form id="form1" runat="server">
    <h2>可以报名的考试</h2>
    <asp:DataGrid ID="DataGrid1" runat="server" AutoGenerateColumns="false">
        <Columns>
            <asp:TemplateColumn HeaderText="编号"><ItemTemplate> <asp:Label ID="L_examId" runat="server" Text='<%# Eval("examId") %>' /></ItemTemplate></asp:TemplateColumn>
            <asp:BoundColumn DataField="title" HeaderText="试卷" />
            <asp:BoundColumn DataField="startTime" HeaderText="开始" DataFormatString="{0:yyyy-MM-dd HH:mm}" />
            <asp:BoundColumn DataField="endTime" HeaderText="结束" DataFormatString="{0:yyyy-MM-dd HH:mm}" />
            <asp:ButtonColumn CommandName="Select" Text="报名" />
        </Columns>
    </asp:DataGrid>
    <p><asp:Label ID="msg" runat="server" Visible="false" /></p>
    <p><a href="enterexam.aspx">我的考试</a></p>
    </form>
</body>
</html>
