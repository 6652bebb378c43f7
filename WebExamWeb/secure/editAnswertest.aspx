<%@ Page Language="C#" Inherits="WebExam.Web.secure_editAnswertest" %>
<%@ Register Src="~/WebControls/WebMsg.ascx" TagName="WebMsg" TagPrefix="uc" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>问答题</title>
    <link href="/css/site.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript" src="/js/testeditor.js"></script>
</head>
<body onload="testEditor.load('e')">
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <uc:WebMsg ID="WebMsg1" runat="server" />
        <h3>问答题</h3>
        <p>题干：<br /><textarea id="test" rows="4" cols="50"></textarea></p>
        <p>参考答案：<br /><textarea id="key" rows="4" cols="50"></textarea></p>
        <p><label><input type="checkbox" id="plain" checked="checked" />纯文本（不勾选时文字按 HTML 显示）</label></p>
        <p>分值：<asp:TextBox ID="TB_score" runat="server" Text="1" Columns="4" />
            难度：<asp:DropDownList ID="DDLdi" runat="server"><asp:ListItem Value="1" Text="容易" /><asp:ListItem Value="2" Text="较易" /><asp:ListItem Value="3" Text="中等" Selected="true" /><asp:ListItem Value="4" Text="较难" /><asp:ListItem Value="5" Text="难" /></asp:DropDownList></p>
        <p>知识点：<br /><asp:ListBox ID="LB_keyPoint" runat="server" SelectionMode="Multiple" Rows="4" /></p>
        <p>注释：<br /><asp:TextBox ID="TB_note" runat="server" TextMode="MultiLine" Rows="2" Columns="50" /></p>
        <p><input type="button" value="保存" onclick="testEditor.save()" />
            <input type="button" value="关闭" onclick="parent.closeEditor()" /></p>
    </form>
</body>
</html>
