<%@ Page Language="C#" Inherits="WebExam.Web.exam_overArtificial_check2" %>
<!DOCTYPE html>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>我阅过的填空题</title>
    <link href="/css/site.css" rel="stylesheet" type="text/css" />
</head>
<body>
    <form id="form1" runat="server">
    <h2>我阅过的填空题</h2>
    <p><asp:RadioButton ID="RadioButton1" runat="server" GroupName="v" Text="全部" Checked="true" /> <asp:RadioButton ID="RadioButton2" runat="server" GroupName="v" Text="本题" /></p>
    <asp:Table ID="Table1" runat="server">
        <asp:TableHeaderRow><asp:TableHeaderCell>考生</asp:TableHeaderCell><asp:TableHeaderCell>试题</asp:TableHeaderCell><asp:TableHeaderCell>题型</asp:TableHeaderCell>
            <asp:TableHeaderCell>标准答案</asp:TableHeaderCell><asp:TableHeaderCell>考生答案</asp:TableHeaderCell><asp:TableHeaderCell>分数</asp:TableHeaderCell><asp:TableHeaderCell>空</asp:TableHeaderCell></asp:TableHeaderRow>
    </asp:Table>
    </form>
</body>
</html>
