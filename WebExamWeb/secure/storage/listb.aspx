<%@ Page Language="C#" Inherits="WebExam.Web.storage_listb" %>
<%@ Register Src="~/WebControls/WebMsg.ascx" TagName="WebMsg" TagPrefix="uc" %>
<%@ Register Src="~/modul_displayTest.ascx" TagName="displayTest" TagPrefix="uc" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>多选题</title>
    <link href="/css/site.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript" src="/js/site.js"></script>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <uc:WebMsg ID="WebMsg1" runat="server" />
        <h3>多选题：<asp:Label ID="L_subjectName" runat="server" /></h3>
        <p>知识点：<asp:DropDownList ID="D_keyPoint" runat="server"><asp:ListItem Value="-1" Text="全部" /></asp:DropDownList>
            难度：<asp:DropDownList ID="D_dgree" runat="server"><asp:ListItem Value="-1" Text="全部" /><asp:ListItem Value="1" Text="容易" /><asp:ListItem Value="2" Text="较易" /><asp:ListItem Value="3" Text="中等" /><asp:ListItem Value="4" Text="较难" /><asp:ListItem Value="5" Text="难" /></asp:DropDownList>
            <asp:Button ID="Btn_ok" runat="server" Text="查询" /></p>
        <p><input type="button" value="添加试题" onclick="parent.openEditor(0)" />
            <asp:Button ID="Btn_delete" runat="server" Text="删除选中的试题" OnClientClick="return confirmdel();" />
            <asp:Button ID="Btn_edit" runat="server" Text="保存" style="display:none" /></p>
        <asp:ListView ID="ListView1" runat="server">
            <LayoutTemplate><table class="tests"><tr><th></th><th>试题</th><th>难度</th><th></th></tr><tr id="itemPlaceholder" runat="server" /></table></LayoutTemplate>
            <ItemTemplate><tr>
                <td><input type="checkbox" name="cb_selected" value='<%# Eval("testId") %>' /></td>
                <td><uc:displayTest runat="server" text='<%# Eval("test") %>' plain='<%# Eval("answerIsPlain") %>' /><br /><%# (Eval("xxA") is DBNull ? "" : "A. " + Server.HtmlEncode(Convert.ToString(Eval("xxA"))) + " ") %><%# (Eval("xxB") is DBNull ? "" : "B. " + Server.HtmlEncode(Convert.ToString(Eval("xxB"))) + " ") %><%# (Eval("xxC") is DBNull ? "" : "C. " + Server.HtmlEncode(Convert.ToString(Eval("xxC"))) + " ") %><%# (Eval("xxD") is DBNull ? "" : "D. " + Server.HtmlEncode(Convert.ToString(Eval("xxD"))) + " ") %><%# (Eval("xxE") is DBNull ? "" : "E. " + Server.HtmlEncode(Convert.ToString(Eval("xxE"))) + " ") %><%# (Eval("xxF") is DBNull ? "" : "F. " + Server.HtmlEncode(Convert.ToString(Eval("xxF"))) + " ") %><br />答案：<%# Eval("keyA") is DBNull ? "" : Server.HtmlEncode(Convert.ToString(Eval("keyA"))) + "（" + Eval("sA", "{0:0.##}") + "） " %><%# Eval("keyB") is DBNull ? "" : Server.HtmlEncode(Convert.ToString(Eval("keyB"))) + "（" + Eval("sB", "{0:0.##}") + "） " %><%# Eval("keyC") is DBNull ? "" : Server.HtmlEncode(Convert.ToString(Eval("keyC"))) + "（" + Eval("sC", "{0:0.##}") + "） " %><%# Eval("keyD") is DBNull ? "" : Server.HtmlEncode(Convert.ToString(Eval("keyD"))) + "（" + Eval("sD", "{0:0.##}") + "） " %>其他（<%# Eval("sOther", "{0:0.##}") %>）</td>
                <td><%# Eval("degree") %></td>
                <td><a href='javascript:parent.openEditor(<%# Eval("testId") %>)'>修改</a></td>
            </tr></ItemTemplate>
            <EmptyDataTemplate><p>没有试题。</p></EmptyDataTemplate>
        </asp:ListView>
        <we:PageNumbersPager ID="PageNumbersPager1" runat="server" />
        <input type="hidden" name="T_note" id="T_note" />
        <input type="hidden" name="T_score" id="T_score" />
        <input type="hidden" name="T_plain" id="T_plain" />
        <input type="hidden" name="T_levle" id="T_levle" />
        <input type="hidden" name="T_kp1" id="T_kp1" />
        <input type="hidden" name="T_kp2" id="T_kp2" />
        <input type="hidden" name="T_insert" id="T_insert" />
        <input type="hidden" name="T_testId" id="T_testId" />
        <input type="hidden" name="T_test" id="T_test" />
        <input type="hidden" name="T_xxa" id="T_xxa" />
        <input type="hidden" name="T_xxb" id="T_xxb" />
        <input type="hidden" name="T_xxc" id="T_xxc" />
        <input type="hidden" name="T_xxd" id="T_xxd" />
        <input type="hidden" name="T_xxe" id="T_xxe" />
        <input type="hidden" name="T_xxf" id="T_xxf" />
        <input type="hidden" name="T_sa" id="T_sa" />
        <input type="hidden" name="T_sb" id="T_sb" />
        <input type="hidden" name="T_sc" id="T_sc" />
        <input type="hidden" name="T_sd" id="T_sd" />
        <input type="hidden" name="T_so" id="T_so" />
        <input type="hidden" name="T_ka" id="T_ka" />
        <input type="hidden" name="T_kb" id="T_kb" />
        <input type="hidden" name="T_kc" id="T_kc" />
        <input type="hidden" name="T_kd" id="T_kd" />
    </form>
</body>
</html>
