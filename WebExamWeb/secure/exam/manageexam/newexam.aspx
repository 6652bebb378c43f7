<%@ Page Language="C#" MasterPageFile="~/Page.Master" Inherits="WebExam.Web.ExamSchedulePage" Title="新建考试" %>
<%@ Register TagPrefix="wc" Namespace="WebExam.WebControls" Assembly="WebExam" %>
<asp:Content ContentPlaceHolderID="ContentHead" runat="server">
    <script type="text/javascript">
        // 考试编号是否可用：页面方法 CheckExamId 返回 "1"/"0" 加图标与说明。
        function checkExamId(source, args) {
            if (window.PageMethods) PageMethods.CheckExamId(args.Value, function (r) { $('#idCheck').html(r.substring(1)); });
            args.IsValid = true;
        }
    </script>
</asp:Content>
<asp:Content ContentPlaceHolderID="mainCopy" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server" EnablePageMethods="true" />
    <h2><asp:Localize ID="Localize1" runat="server" Text="用试卷新建考试" /></h2>
    <p><asp:Localize ID="Localize3" runat="server" Text="考试编号：" /><asp:TextBox ID="TextBoxid" runat="server" />
        <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="TextBoxid" ErrorMessage="请输入考试编号" />
        <asp:CustomValidator ID="CustomValidator1" runat="server" ControlToValidate="TextBoxid" ClientValidationFunction="checkExamId" />
        <span id="idCheck"></span> <asp:Localize ID="Localize4" runat="server" Text="（字母、数字、下划线或连字符）" /></p>
    <p><asp:Localize ID="Localize5" runat="server" Text="开始时间（年-月-日 时 分）：" /><asp:TextBox ID="TB_start" runat="server" />
        <asp:Image ID="ImgBntCalc" runat="server" ImageUrl="~/images/calendar.svg" AlternateText="日历" />
        <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender1" runat="server" TargetControlID="TB_start" MaskType="Date" />
        <ajaxToolkit:MaskedEditValidator ID="MaskedEditValidator1" runat="server" ControlToValidate="TB_start" ControlExtender="MaskedEditExtender1" ErrorMessage="日期不正确" />
        <ajaxToolkit:CalendarExtender ID="CalendarExtender1" runat="server" TargetControlID="TB_start" />
        <wc:NumberList ID="DDL_hour1" runat="server" Count="24" />时 <wc:NumberList ID="DDL_minute1" runat="server" Count="60" />分</p>
    <p><asp:Localize ID="Localize6" runat="server" Text="结束时间：" /><asp:TextBox ID="TB_end" runat="server" />
        <asp:Image ID="ImgBntCalc2" runat="server" ImageUrl="~/images/calendar.svg" AlternateText="日历" />
        <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender2" runat="server" TargetControlID="TB_end" MaskType="Date" />
        <ajaxToolkit:MaskedEditValidator ID="MaskedEditValidator2" runat="server" ControlToValidate="TB_end" ControlExtender="MaskedEditExtender2" ErrorMessage="日期不正确" />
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
    <p><asp:Localize ID="Localize77" runat="server" Text="进入次数：" />
        <asp:DropDownList ID="DDL_el" runat="server">
            <asp:ListItem Value="0" Text="不限" /><asp:ListItem Value="1" Text="1 次" /><asp:ListItem Value="2" Text="2 次" /><asp:ListItem Value="3" Text="3 次" />
        </asp:DropDownList>
        <asp:CheckBox ID="CB_lockPage" runat="server" Text="考试中锁定窗口" /></p>
    <p><asp:Button ID="Button1" runat="server" Text="建立考试" /> <asp:Localize ID="Localize2" runat="server" Text="建立后设置考生。" /></p>
</asp:Content>
