<%@ Page Language="C#" Inherits="WebExam.Web.secure_multimedia_mytempfile" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>我的临时文件</title>
    <link href="/css/site.css" rel="stylesheet" type="text/css" />
</head>
<body>
    <form id="form1" runat="server">
        <h2>我的临时文件</h2>
        <ul>
            <asp:Repeater ID="Repeater1" runat="server">
                <ItemTemplate><li><a href='<%# folderUrl + Container.DataItem %>' target="_blank"><%# Container.DataItem %></a></li></ItemTemplate>
            </asp:Repeater>
        </ul>
        <p><a href="uploadzip.aspx">再上传压缩包</a></p>
    </form>
</body>
</html>
