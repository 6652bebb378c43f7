<%@ Page Language="C#" MasterPageFile="~/Page.Master" Inherits="WebExam.Web.secure_editselfinfo" Title="修改个人资料" %>
<asp:Content ContentPlaceHolderID="mainCopy" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server" />
    <h2>修改个人资料</h2>
    <p>用户名：<asp:Label ID="L_userId" runat="server" /></p>
    <p>照片（jpg，不超过 50KB）：<asp:FileUpload ID="Fpath" runat="server" /></p>
    <p>姓名：<asp:TextBox ID="TB_userName" runat="server" />
        <asp:RequiredFieldValidator ID="RequiredFieldValidator20" runat="server" ControlToValidate="TB_userName" ErrorMessage="请输入姓名" /></p>
    <p>性别：<asp:RadioButtonList ID="gender" runat="server" RepeatDirection="Horizontal" RepeatLayout="Flow">
            <asp:ListItem Value="1" Text="男" />
            <asp:ListItem Value="0" Text="女" />
        </asp:RadioButtonList>
        <asp:RequiredFieldValidator ID="RequiredFieldValidator9" runat="server" ControlToValidate="gender" ErrorMessage="请选择性别" /></p>
    <p>出生日期（年-月-日）：<asp:TextBox ID="TB_birthday" runat="server" />
        <asp:ImageButton ID="ImgBntCalc" runat="server" ImageUrl="~/images/calendar.svg" AlternateText="日历" OnClientClick="return false;" CausesValidation="false" />
        <ajaxToolkit:MaskedEditExtender ID="MaskedEditExtender1" runat="server" TargetControlID="TB_birthday" MaskType="Date" />
        <ajaxToolkit:MaskedEditValidator ID="MaskedEditValidator5" runat="server" ControlToValidate="TB_birthday" ControlExtender="MaskedEditExtender1" ErrorMessage="日期不正确" />
        <ajaxToolkit:CalendarExtender ID="CalendarExtender1" runat="server" TargetControlID="TB_birthday" />
        <asp:RequiredFieldValidator ID="RequiredFieldValidator8" runat="server" ControlToValidate="TB_birthday" ErrorMessage="请输入出生日期" /></p>
    <p>电子邮件：<input id="TB_email" type="text" runat="server" />
        <asp:RegularExpressionValidator ID="RegularExpressionValidator1" runat="server" ControlToValidate="TB_email" ValidationExpression="\w+([-+.']\w+)*@\w+([-.]\w+)*\.\w+([-.]\w+)*" ErrorMessage="电子邮件格式不正确" /></p>
    <p><asp:Button ID="Btn_save" runat="server" Text="保存" /> <asp:Label ID="L_msg" runat="server" /></p>
</asp:Content>
