<%@ Page Language="C#" Inherits="WebExam.Web.exam_editpaper_editpaper2" ValidateRequest="false" %>
<!DOCTYPE html>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>编辑文字</title>
    <link href="/css/site.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript">var _text = '<%= getText() %>';</script>
</head>
<body>
    <form id="form1" runat="server">
        <asp:TextBox ID="newscontent" runat="server" TextMode="MultiLine" Rows="15" Columns="70" />
        <asp:RequiredFieldValidator ID="RequiredFieldValidator2" runat="server" ControlToValidate="newscontent" ErrorMessage="请输入文字" EnableClientScript="false" />
        <p><asp:Button ID="Button1" runat="server" Text="确定" /></p>
    </form>
</body>
</html>
