<%@ Page Language="C#" Inherits="WebExam.Web.secure_editpaper_edittest" %>
<%@ Register Src="~/WebControls/WebMsg.ascx" TagName="WebMsg" TagPrefix="uc" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>单选题</title>
    <link href="/css/site.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript" src="/js/testeditor.js"></script>
</head>
<body onload="testEditor.load('a')">
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <uc:WebMsg ID="WebMsg1" runat="server" />
        <h3>单选题</h3>
        <p>题干：<br /><textarea id="test" rows="4" cols="50"></textarea></p>
        <p>选项（A、B 必填），选各项所得的分值（满分为 1）：</p>
        <p>A. <textarea id="xxA" rows="2" cols="50"></textarea>
            分值：<asp:DropDownList ID="D_A" runat="server"><asp:ListItem Value="1" Text="1" /><asp:ListItem Value="0.75" Text="0.75" /><asp:ListItem Value="0.5" Text="0.5" /><asp:ListItem Value="0.25" Text="0.25" /><asp:ListItem Value="0" Text="0" Selected="true" /><asp:ListItem Value="-0.25" Text="-0.25" /><asp:ListItem Value="-0.5" Text="-0.5" /><asp:ListItem Value="-0.75" Text="-0.75" /><asp:ListItem Value="-1" Text="-1" /></asp:DropDownList></p>
        <p>B. <textarea id="xxB" rows="2" cols="50"></textarea>
            分值：<asp:DropDownList ID="D_B" runat="server"><asp:ListItem Value="1" Text="1" /><asp:ListItem Value="0.75" Text="0.75" /><asp:ListItem Value="0.5" Text="0.5" /><asp:ListItem Value="0.25" Text="0.25" /><asp:ListItem Value="0" Text="0" Selected="true" /><asp:ListItem Value="-0.25" Text="-0.25" /><asp:ListItem Value="-0.5" Text="-0.5" /><asp:ListItem Value="-0.75" Text="-0.75" /><asp:ListItem Value="-1" Text="-1" /></asp:DropDownList></p>
        <p>C. <textarea id="xxC" rows="2" cols="50"></textarea>
            分值：<asp:DropDownList ID="D_C" runat="server"><asp:ListItem Value="1" Text="1" /><asp:ListItem Value="0.75" Text="0.75" /><asp:ListItem Value="0.5" Text="0.5" /><asp:ListItem Value="0.25" Text="0.25" /><asp:ListItem Value="0" Text="0" Selected="true" /><asp:ListItem Value="-0.25" Text="-0.25" /><asp:ListItem Value="-0.5" Text="-0.5" /><asp:ListItem Value="-0.75" Text="-0.75" /><asp:ListItem Value="-1" Text="-1" /></asp:DropDownList></p>
        <p>D. <textarea id="xxD" rows="2" cols="50"></textarea>
            分值：<asp:DropDownList ID="D_D" runat="server"><asp:ListItem Value="1" Text="1" /><asp:ListItem Value="0.75" Text="0.75" /><asp:ListItem Value="0.5" Text="0.5" /><asp:ListItem Value="0.25" Text="0.25" /><asp:ListItem Value="0" Text="0" Selected="true" /><asp:ListItem Value="-0.25" Text="-0.25" /><asp:ListItem Value="-0.5" Text="-0.5" /><asp:ListItem Value="-0.75" Text="-0.75" /><asp:ListItem Value="-1" Text="-1" /></asp:DropDownList></p>
        <p>E. <textarea id="xxE" rows="2" cols="50"></textarea>
            分值：<asp:DropDownList ID="D_E" runat="server"><asp:ListItem Value="1" Text="1" /><asp:ListItem Value="0.75" Text="0.75" /><asp:ListItem Value="0.5" Text="0.5" /><asp:ListItem Value="0.25" Text="0.25" /><asp:ListItem Value="0" Text="0" Selected="true" /><asp:ListItem Value="-0.25" Text="-0.25" /><asp:ListItem Value="-0.5" Text="-0.5" /><asp:ListItem Value="-0.75" Text="-0.75" /><asp:ListItem Value="-1" Text="-1" /></asp:DropDownList></p>
        <p>F. <textarea id="xxF" rows="2" cols="50"></textarea>
            分值：<asp:DropDownList ID="D_F" runat="server"><asp:ListItem Value="1" Text="1" /><asp:ListItem Value="0.75" Text="0.75" /><asp:ListItem Value="0.5" Text="0.5" /><asp:ListItem Value="0.25" Text="0.25" /><asp:ListItem Value="0" Text="0" Selected="true" /><asp:ListItem Value="-0.25" Text="-0.25" /><asp:ListItem Value="-0.5" Text="-0.5" /><asp:ListItem Value="-0.75" Text="-0.75" /><asp:ListItem Value="-1" Text="-1" /></asp:DropDownList></p>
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
