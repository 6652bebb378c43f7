<%@ Page Language="C#" Inherits="WebExam.Web.storage_listd" %>
<%@ Register Src="~/WebControls/WebMsg.ascx" TagName="WebMsg" TagPrefix="uc" %>
<%@ Register Src="~/modul_displayTest.ascx" TagName="displayTest" TagPrefix="uc" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>判断题</title>
    <link href="/css/site.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript" src="/js/site.js"></script>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <uc:WebMsg ID="WebMsg1" runat="server" />
        <h3>判断题：<asp:Label ID="L_subjectName" runat="server" /></h3>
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
                <td><uc:displayTest runat="server" text='<%# Eval("test") %>' plain='<%# Eval("answerIsPlain") %>' /><br />对（<%# Eval("scoreYes", "{0:0.##}") %>） 错（<%# Eval("scoreNo", "{0:0.##}") %>）</td>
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
        <input type="hidden" name="T_SY" id="T_SY" />
        <input type="hidden" name="T_SN" id="T_SN" />
    </form>
</body>
</html>
