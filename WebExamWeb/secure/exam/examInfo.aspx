<%@ Page Language="C#" Inherits="WebExam.Web.secure_exam_examInfo" %>
<%@ Register TagPrefix="wc" Namespace="WebExam.WebControls" Assembly="WebExam" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>考试设置</title>
    <link href="/css/site.css" rel="stylesheet" type="text/css" />
</head>
<body>
    <form id="Form1" runat="server">
    <h2><asp:Localize ID="Localize4" runat="server" Text="考试设置" /></h2>
    <fieldset disabled="disabled">
    <p><asp:Localize ID="Localize5" runat="server" Text="开始时间（年-月-日 时 分）：" /><asp:TextBox ID="TB_start" runat="server" />
        <wc:NumberList ID="DDL_hour1" runat="server" Count="24" />时 <wc:NumberList ID="DDL_minute1" runat="server" Count="60" />分</p>
    <p>结束时间：<asp:TextBox ID="TB_end" runat="server" />
        <wc:NumberList ID="DDL_hour2" runat="server" Count="24" />时 <wc:NumberList ID="DDL_minute2" runat="server" Count="60" />分</p>
    <p>考试时长（分钟）：<asp:TextBox ID="TextBoxkssj" runat="server" /></p>
    <p><asp:Localize ID="Localize7" runat="server" Text="试题显示：" />
        <asp:RadioButton ID="R_page" runat="server" GroupName="page" Text="全部在一页" />
        <asp:RadioButton ID="R_nopage" runat="server" GroupName="page" Text="分页" /></p>
    <p><asp:Localize ID="Localize70" runat="server" Text="试题次序：" />
        <asp:RadioButton ID="CB_ran0" runat="server" GroupName="ran" Text="固定" />
        <asp:RadioButton ID="CB_ran1" runat="server" GroupName="ran" Text="随机" />
        <asp:RadioButton ID="CB_ran2" runat="server" GroupName="ran" Text="分页随机" /></p>
    <p><asp:Localize ID="Localize71" runat="server" Text="成绩公布：" />
        <asp:RadioButton ID="scoreList0" runat="server" GroupName="score" Text="不公布" />
        <asp:RadioButton ID="scoreList1" runat="server" GroupName="score" Text="只公布成绩" />
        <asp:RadioButton ID="scoreList2" runat="server" GroupName="score" Text="公布成绩与答案" /></p>
    <p><asp:Localize ID="Localize8" runat="server" Text="成绩方式：" />
        <asp:RadioButton ID="RB_score" runat="server" GroupName="result" Text="分数" />
        <asp:RadioButton ID="RB_level" runat="server" GroupName="result" Text="等级" /></p>
    <p>进入次数：
        <asp:DropDownList ID="DDL_el" runat="server">
            <asp:ListItem Value="0" Text="不限" /><asp:ListItem Value="1" Text="1 次" /><asp:ListItem Value="2" Text="2 次" /><asp:ListItem Value="3" Text="3 次" />
        </asp:DropDownList>
        <asp:CheckBox ID="CB_lockPage" runat="server" Text="考试中锁定窗口" />
        <asp:CheckBox ID="webEnter" runat="server" Text="考生可自行报名" /></p>
    </fieldset>
    </form>
</body>
</html>
