<%@ Page Language="C#" Inherits="WebExam.Web.ExamEndDatePage" %>
<!DOCTYPE html>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>已结束的考试</title>
    <link href="/css/site.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript">
        function check() {
            if (isNaN(Date.parse(document.getElementsByName('enddatebox')[0].value))) { alert('日期格式不正确。'); return false; }
            return true;
        }
    </script>
</head>
<body>
    <form id="form1" runat="server">
    <h2>到 <asp:Label ID="Label_date" runat="server" /> 为止已结束的考试</h2>
    <p>截止日期（年-月-日）：<input name="enddatebox" /> <asp:Button ID="BtnQ" runat="server" Text="查询" /></p>
    <asp:DataGrid ID="DataGrid2" runat="server" />
    </form>
</body>
</html>
