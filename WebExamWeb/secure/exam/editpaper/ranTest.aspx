<%@ Page Language="C#" Inherits="WebExam.Web.exam_editpaper_ranTest" %>
<!DOCTYPE html>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>随机抽题</title>
    <link href="/css/site.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript">
        // 确定：把抽题的设置交给打开本窗口的编辑页（加到大题 ?theme= 中），然后关闭。
        function ok() {
            var f = document.forms[0], v = function (name) { var e = f.querySelector('[name$="' + name + '"]'); return e ? e.value : ''; };
            var theme = (/[?&]theme=([^&]*)/.exec(location.search) || [])[1];
            opener.paperEdit({ op: 'addRanTest', theme: theme, total: v('RTB_testTotal'), score: v('RTB_score'), level: v('DDL_d'), kp: v('LB_keyPoint') });
            window.close();
        }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <p>科目：<asp:Label ID="L_selectedSubjectName" runat="server" /><asp:TextBox ID="TB_selectedSubjectId" runat="server" Visible="false" /></p>
        <p>题型：<asp:Label ID="L_tx" runat="server" /></p>
        <p>难度：<asp:DropDownList ID="DDL_d" runat="server" AutoPostBack="true"><asp:ListItem Value="-1" Text="全部" /><asp:ListItem Value="1" Text="容易" /><asp:ListItem Value="2" Text="较易" /><asp:ListItem Value="3" Text="中等" /><asp:ListItem Value="4" Text="较难" /><asp:ListItem Value="5" Text="难" /></asp:DropDownList></p>
        <p>知识点：<asp:ListBox ID="LB_keyPoint" runat="server" AutoPostBack="true" Rows="5" /></p>
        <p>题库中有 <asp:Label ID="L_testTotal" runat="server" /> 道</p>
        <p>抽取道数：<telerik:RadNumericTextBox ID="RTB_testTotal" runat="server" /> 每道分数：<telerik:RadNumericTextBox ID="RTB_score" runat="server" /></p>
        <p><asp:Label ID="Label1" runat="server" Text="您不能使用这个科目的题库。" Visible="false" /></p>
        <p><input type="button" value="确定" onclick="ok()" /></p>
    </form>
</body>
</html>
