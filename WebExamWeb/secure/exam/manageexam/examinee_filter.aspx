<%@ Page Language="C#" Inherits="WebExam.Web.examinee_filter" %>
<!DOCTYPE html>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>按以前的成绩加考生</title>
    <link href="/css/site.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript">
        function check() {
            var r = document.querySelector('[name=RadioName]:checked'), p = document.getElementsByName('point')[0].value;
            if (!r || p === '' || isNaN(p)) { alert('请选择考试并输入分数。'); return false; }
            return true;
        }
    </script>
</head>
<body>
    <form id="Form1" runat="server">
    <p>选一场已结束的考试：</p>
    <asp:DataGrid ID="DataGrid1" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="10">
        <Columns>
            <asp:TemplateColumn><ItemTemplate><input type="radio" name="RadioName" value="<%# Eval("examId") %>" /></ItemTemplate></asp:TemplateColumn>
            <asp:BoundColumn DataField="examId" HeaderText="编号" />
            <asp:BoundColumn DataField="title" HeaderText="试卷" />
            <asp:BoundColumn DataField="endTime" HeaderText="结束时间" DataFormatString="{0:yyyy-MM-dd HH:mm}" />
        </Columns>
    </asp:DataGrid>
    <p>成绩 <select name="operator"><option value="1">不低于</option><option value="2">高于</option><option value="3">不高于</option><option value="4">低于</option></select>
        <input name="point" /> 分的考生 <asp:Button ID="Button_ok" runat="server" Text="加入" /></p>
    </form>
</body>
</html>
