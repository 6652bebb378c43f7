<%@ Page Language="C#" Inherits="WebExam.Web.exam_score_admscore" %>
<!DOCTYPE html>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>考试成绩管理</title>
    <link href="/css/site.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript" src="/js/site.js"></script>
</head>
<body>
    <form id="form1" runat="server">
    <h2><asp:Localize ID="Localize1" runat="server" Text="已结束的考试" /></h2>
    <asp:DataGrid ID="DataGrid2" runat="server" AutoGenerateColumns="false" DataKeyField="examId" AllowPaging="true" PageSize="15">
        <Columns>
            <asp:BoundColumn DataField="examId" HeaderText="编号" />
            <asp:BoundColumn DataField="title" HeaderText="试卷" />
            <asp:BoundColumn DataField="endTime" HeaderText="结束时间" DataFormatString="{0:yyyy-MM-dd HH:mm}" />
            <asp:BoundColumn DataField="examinees" HeaderText="考生" />
            <asp:BoundColumn DataField="submitted" HeaderText="交卷" />
            <asp:ButtonColumn CommandName="Delete" Text="删除" />
        </Columns>
    </asp:DataGrid>
    <p><asp:Localize ID="Localize2" runat="server" Text="删除考试时一并删除其考生与成绩。" /></p>
    </form>
</body>
</html>
