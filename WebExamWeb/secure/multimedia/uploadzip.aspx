<%@ Page Language="C#" Inherits="WebExam.Web.secure_multimedia_uploadzip" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>上传压缩包</title>
    <link href="/css/site.css" rel="stylesheet" type="text/css" />
</head>
<body>
    <form id="form1" runat="server" enctype="multipart/form-data">
        <h2>上传压缩包</h2>
        <p>zip 文件解压到你的临时文件夹（先清空）。</p>
        <p><input type="file" id="Fpath" runat="server" /> <asp:Button ID="Button1" runat="server" Text="上传" /></p>
    </form>
</body>
</html>
