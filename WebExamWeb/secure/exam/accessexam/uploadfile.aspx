<%@ Page Language="C#" Inherits="WebExam.Web.secure_exam_accessexam_upload" %>
<!DOCTYPE html>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>上传答案文件</title>
</head>
<body>
    <form id="form1" runat="server" enctype="multipart/form-data">
    <p>选择文件：<input id="Fpath" type="file" runat="server" /></p>
    <p><asp:Button ID="Btn_OK" runat="server" Text="上传" /></p>
    </form>
</body>
</html>
