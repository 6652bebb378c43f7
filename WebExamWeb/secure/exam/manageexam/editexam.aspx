<%@ Page Language="C#" Inherits="WebExam.Web.editexam" %>
<%@ Register TagPrefix="wc" Namespace="WebExam.WebControls" Assembly="WebExam" %>
<%@ Register Src="~/WebControls/WebMsg.ascx" TagName="WebMsg" TagPrefix="uc" %>
<!DOCTYPE html>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>修改考试设置</title>
    <link href="/css/site.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript">
        function saveSuccess() { alert('保存成功。'); }
    </script>
</head>
<body>
    <form id="Form1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server" />
    <uc:WebMsg ID="WebMsg1" runat="server" />
    <asp:Label ID="alertSuccess" runat="server" />
    <h2>修改考试设置</h2>
    <p><asp:Localize ID="Localize4" runat="server" Text="考试编号：" /><asp:Label ID="L_examid" runat="server" /></p>
    <p><asp:Localize ID="Localize5" runat="server" Text="开始时间（年-月-日 时 分）：" /><asp:TextBox ID="TB_start" runat="server" />
        <asp:Image ID="ImgBntCalc" runat="server" ImageUrl="~/images/calendar.svg" AlternateText="日历" />
        <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender2" runat="server" TargetControlID="TB_start" MaskType="Date" />
        <ajaxToolkit:MaskedEditValidator ID="MaskedEditValidator5" runat="server" ControlToValidate="TB_start" ControlExtender="MaskedEditExtender2" ErrorMessage="日期不正确" />
        <ajaxToolkit:CalendarExtender ID="CalendarExtender1" runat="server" TargetControlID="TB_start" />
        <wc:NumberList ID="DDL_hour1" runat="server" Count="24" />时 <wc:NumberList ID="DDL_minute1" runat="server" Count="60" />分</p>
    <p>结束时间：<asp:TextBox ID="TB_end" runat="server" />
        <asp:Image ID="ImgBntCalc2" runat="server" ImageUrl="~/images/calendar.svg" AlternateText="日历" />
        <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender1" runat="server" TargetControlID="TB_end" MaskType="Date" />
        <ajaxToolkit:MaskedEditValidator ID="MaskedEditValidator1" runat="server" ControlToValidate="TB_end" ControlExtender="MaskedEditExtender1" ErrorMessage="日期不正确" />
        <ajaxToolkit:CalendarExtender ID="CalendarExtender2" runat="server" TargetControlID="TB_end" />
        <wc:NumberList ID="DDL_hour2" runat="server" Count="24" />时 <wc:NumberList ID="DDL_minute2" runat="server" Count="60" />分</p>
    <p>考试时长（分钟）：<asp:TextBox ID="TextBoxkssj" runat="server" />
        <asp:RequiredFieldValidator ID="Requiredfieldvalidator3" runat="server" ControlToValidate="TextBoxkssj" ErrorMessage="请输入考试时长" /></p>
    <p><asp:Localize ID="Localize7" runat="server" Text="试题显示：" />
        <asp:RadioButton ID="R_page" runat="server" GroupName="page" Text="全部在一页" Checked="true" />
        <asp:RadioButton ID="R_nopage" runat="server" GroupName="page" Text="分页" /></p>
    <p><asp:Localize ID="Localize70" runat="server" Text="试题次序：" />
        <asp:RadioButton ID="CB_ran0" runat="server" GroupName="ran" Text="固定" Checked="true" />
        <asp:RadioButton ID="CB_ran1" runat="server" GroupName="ran" Text="随机" />
        <asp:RadioButton ID="CB_ran2" runat="server" GroupName="ran" Text="分页随机" /></p>
    <p><asp:Localize ID="Localize71" runat="server" Text="成绩公布：" />
        <asp:RadioButton ID="scoreList0" runat="server" GroupName="score" Text="不公布" Checked="true" />
        <asp:RadioButton ID="scoreList1" runat="server" GroupName="score" Text="只公布成绩" />
        <asp:RadioButton ID="scoreList2" runat="server" GroupName="score" Text="公布成绩与答案" /></p>
    <p><asp:Localize ID="Localize8" runat="server" Text="成绩方式：" />
        <asp:RadioButton ID="RB_score" runat="server" GroupName="result" Text="分数" Checked="true" />
        <asp:RadioButton ID="RB_level" runat="server" GroupName="result" Text="等级" /></p>
    <p>进入次数：
        <asp:DropDownList ID="DDL_el" runat="server">
            <asp:ListItem Value="0" Text="不限" /><asp:ListItem Value="1" Text="1 次" /><asp:ListItem Value="2" Text="2 次" /><asp:ListItem Value="3" Text="3 次" />
        </asp:DropDownList>
        <asp:CheckBox ID="CB_lockPage" runat="server" Text="考试中锁定窗口" />
        <asp:CheckBox ID="webEnter" runat="server" Text="考生可自行报名" /></p>
    <p><asp:Button ID="Button1" runat="server" Text="保存" /></p>
    </form>
</body>
</html>
