<%@ Page Language="C#" Inherits="WebExam.Web.exam_editpaper_keypaper2" %>
<!DOCTYPE html>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>答案</title>
    <link href="/css/site.css" rel="stylesheet" type="text/css" />
</head>
<body>
    <form id="form1" runat="server">
        <h3>答案</h3>
        <textarea id="key" name="key" rows="10" cols="60"></textarea>
    </form>
</body>
</html>
