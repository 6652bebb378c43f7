<%@ Page Language="C#" Inherits="WebExam.Web.paper_listf" %>
<%@ Register Src="~/WebControls/WebMsg.ascx" TagName="WebMsg" TagPrefix="uc" %>
<%@ Register Src="~/modul_displayTest.ascx" TagName="displayTest" TagPrefix="uc" %>
<!DOCTYPE html>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>选择题</title>
    <link href="/css/site.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript" src="/js/site.js"></script>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <uc:WebMsg ID="WebMsg1" runat="server" />
        <h3>选择题：<asp:Label ID="L_subjectName" runat="server" /></h3>
        <p>知识点：<asp:DropDownList ID="D_keyPoint" runat="server"><asp:ListItem Value="-1" Text="全部" /></asp:DropDownList>
            难度：<asp:DropDownList ID="D_dgree" runat="server"><asp:ListItem Value="-1" Text="全部" /><asp:ListItem Value="1" Text="容易" /><asp:ListItem Value="2" Text="较易" /><asp:ListItem Value="3" Text="中等" /><asp:ListItem Value="4" Text="较难" /><asp:ListItem Value="5" Text="难" /></asp:DropDownList>
            <asp:Button ID="Btn_ok" runat="server" Text="查询" /></p>
        <asp:ListView ID="ListView1" runat="server">
            <LayoutTemplate><table class="tests"><tr><th>编号</th><th>试题</th><th>难度</th><th></th></tr><tr id="itemPlaceholder" runat="server" /></table></LayoutTemplate>
            <ItemTemplate><tr>
                <td><%# Eval("testId") %></td>
                <td><%# (Eval("xxA") is DBNull ? "" : " A. " + Server.HtmlEncode(Convert.ToString(Eval("xxA")))) %><%# (Eval("xxB") is DBNull ? "" : " B. " + Server.HtmlEncode(Convert.ToString(Eval("xxB")))) %><%# (Eval("xxC") is DBNull ? "" : " C. " + Server.HtmlEncode(Convert.ToString(Eval("xxC")))) %><%# (Eval("xxD") is DBNull ? "" : " D. " + Server.HtmlEncode(Convert.ToString(Eval("xxD")))) %></td>
                <td><%# Eval("degree") %></td>
                <td><a href="javascript:top.pick(<%# Eval("testId") %>)">选入试卷</a></td>
            </tr></ItemTemplate>
            <EmptyDataTemplate><p>没有试题。</p></EmptyDataTemplate>
        </asp:ListView>
        <we:PageNumbersPager ID="PageNumbersPager1" runat="server" />
    </form>
</body>
</html>
