<%@ Page Language="C#" Inherits="WebExam.Web.enterExam" %>
<!DOCTYPE html>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>我的考试</title>
    <link href="/css/site.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript">
        function enterExam(btn) { return confirm('现在进入考试吗？进入后开始计时。'); }
    </script>
</head>
<body>
    <form id="form1" runat="server">
    <h2>我的考试</h2>
    <asp:Label ID="LL_ip" runat="server" />
    <asp:DataGrid ID="DataGrid1" runat="server" AutoGenerateColumns="false" DataKeyField="examId">
        <Columns>
            <asp:ButtonColumn ButtonType="PushButton" CommandName="Select" Text="进入考试" />
            <asp:BoundColumn DataField="examId" HeaderText="编号" />
            <asp:BoundColumn DataField="title" HeaderText="试卷" />
            <asp:BoundColumn DataField="startTime" HeaderText="开始" DataFormatString="{0:yyyy-MM-dd HH:mm}" />
            <asp:BoundColumn DataField="endTime" HeaderText="结束" DataFormatString="{0:yyyy-MM-dd HH:mm}" />
            <asp:BoundColumn DataField="timeLen" HeaderText="时长（分钟）" />
            <asp:BoundColumn DataField="enterTime" HeaderText="进入时间" DataFormatString="{0:yyyy-MM-dd HH:mm}" />
            <asp:BoundColumn DataField="submitTime" HeaderText="交卷时间" DataFormatString="{0:yyyy-MM-dd HH:mm}" />
            <asp:BoundColumn DataField="score" HeaderText="成绩" />
            <asp:BoundColumn DataField="ip1" HeaderText="机器 IP 从" />
            <asp:BoundColumn DataField="ip2" HeaderText="到" />
            <asp:BoundColumn DataField="useLevelForResult" HeaderText="按等级" />
        </Columns>
    </asp:DataGrid>
    <p><a href="myscore.aspx">我的成绩</a> <a href="webenterlist.aspx">报名参加考试</a> <a href="../logout.aspx">退出</a></p>
    </form>
</body>
</html>
