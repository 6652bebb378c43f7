<%@ Page Language="C#" Inherits="WebExam.Web.newcomment" ValidateRequest="false" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>提交解答</title>
    <link href="/css/site.css" rel="stylesheet" type="text/css" />
</head>
<body>
    <form id="Form1" runat="server">
        <h2>提交解答</h2>
        <input type="hidden" name="filename" value="" />
        <p><textarea name="test_0" rows="10" cols="80"></textarea></p>
        <p><select name="plainTextBox"><option value="1">纯文本</option><option value="0">HTML</option></select>
            <asp:Button ID="Bttj" runat="server" Text="提交" /></p>
    </form>
</body>
</html>
