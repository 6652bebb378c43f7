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
        <asp:RequiredFieldValidator ID="RequiredFieldValidator2" runat="server" ControlToValidate="newscontent" ErrorMessage="请输入文字" />
        <p><asp:Button ID="Button1" runat="server" Text="确定" OnClientClick="return Page_ClientValidate() && done()" /></p>
    </form>
    <script type="text/javascript">
        // 编辑页的文字（?theme= 大题、?test= 试题，都不给时为试卷的）：确定时交给打开本窗口的编辑页，然后关闭。
        document.getElementById('newscontent').value = _text;
        function done() {
            var q = function (name) { return (new RegExp('[?&]' + name + '=([^&]*)').exec(location.search) || [])[1] || ''; };
            opener.paperEdit({ op: 'text', theme: q('theme'), test: q('test'), text: document.getElementById('newscontent').value });
            window.close();
            return false;
        }
    </script>
</body>
</html>
