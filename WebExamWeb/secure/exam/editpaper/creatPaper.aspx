<%@ Page Language="C#" Inherits="WebExam.Web.exam_editpaper_creatPaper" %>
<!DOCTYPE html>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>新建试卷</title>
    <link href="/css/site.css" rel="stylesheet" type="text/css" />
</head>
<body>
    <form id="form1" runat="server">
        <p>标题：<input type="text" id="sjbt" runat="server" size="40" />
            <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="sjbt" ErrorMessage="请输入标题" EnableClientScript="false" />
            <asp:CustomValidator ID="CustomValidatorTitle" runat="server" ControlToValidate="sjbt" /></p>
        <p>种类：<asp:RadioButton ID="R_d" runat="server" GroupName="paperType" Text="标准试卷" Checked="true" />
            <asp:RadioButton ID="R_z" runat="server" GroupName="paperType" Text="整页试卷" /></p>
        <p><asp:Button ID="tj" runat="server" Text="新建" /></p>
        <asp:Label ID="L_exmsg" runat="server" Visible="false" />
    </form>
</body>
</html>
