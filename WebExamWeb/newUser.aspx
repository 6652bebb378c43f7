<%@ Page Language="C#" MasterPageFile="~/Page.Master" Inherits="WebExam.Web.newUser" Title="新用户注册" %>
<asp:Content ContentPlaceHolderID="mainCopy" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server" EnablePageMethods="true" />
    <script type="text/javascript">
        // 用户名是否可用：CheckUser 返回 "1"/"0" 加上说明。
        var userIdFree = null;
        function checkUserId(box) {
            PageMethods.CheckUser(box.value, function (r) {
                userIdFree = r.charAt(0) == '1';
                document.getElementById('userIdMsg').innerHTML = r.substring(1);
            });
        }
        function validateUserId(source, args) { args.IsValid = userIdFree !== false; }
        function lifeDateChanged(list) {
            document.getElementById('DDL_len').style.display = list.value == 'l' ? 'none' : '';
        }
    </script>
    <h2>新用户注册</h2>
    <p>部门：<asp:Label ID="L_fullPartName" runat="server" /></p>
    <p>有效期：<asp:DropDownList ID="DDL_lifeDate" runat="server" onchange="lifeDateChanged(this)">
            <asp:ListItem Value="l" Text="长期" />
            <asp:ListItem Value="y" Text="年" />
            <asp:ListItem Value="m" Text="月" />
            <asp:ListItem Value="d" Text="天" />
        </asp:DropDownList>
        <asp:DropDownList ID="DDL_len" runat="server" ClientIDMode="Static" /></p>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server"><ContentTemplate>
    <p>用户名：<asp:TextBox ID="TB_userId" runat="server" onblur="checkUserId(this)" />
        <asp:RequiredFieldValidator ID="RequiredFieldValidator2" runat="server" ControlToValidate="TB_userId" ErrorMessage="请输入用户名" />
        <asp:CustomValidator ID="CustomValidatorUserId" runat="server" ControlToValidate="TB_userId" ClientValidationFunction="validateUserId" ErrorMessage="用户名不可用" />
        <span id="userIdMsg"></span></p>
    </ContentTemplate></asp:UpdatePanel>
    <p>密码：<asp:TextBox ID="TB_password" runat="server" TextMode="Password" />
        <asp:RequiredFieldValidator ID="RequiredFieldValidator3" runat="server" ControlToValidate="TB_password" ErrorMessage="请输入密码" /></p>
    <p>确认密码：<asp:TextBox ID="TB_password_cf" runat="server" TextMode="Password" />
        <asp:RequiredFieldValidator ID="RequiredFieldValidator4" runat="server" ControlToValidate="TB_password_cf" ErrorMessage="请再输入一次" />
        <asp:CompareValidator ID="CompareValidator1" runat="server" ControlToValidate="TB_password_cf" ControlToCompare="TB_password" ErrorMessage="两次输入的密码不一致" /></p>
    <p>照片（jpg，不超过 50KB）：<asp:FileUpload ID="Fpath" runat="server" /></p>
    <p>姓名：<asp:TextBox ID="TB_userName" runat="server" />
        <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="TB_userName" ErrorMessage="请输入姓名" /></p>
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
    <p>密码问题：<input id="TB_question" type="text" runat="server" /></p>
    <p>答案：<input id="TB_answer" type="text" runat="server" /></p>
    <p><asp:Button ID="Btn_save" runat="server" Text="注册" /> <asp:Label ID="L_msg" runat="server" /></p>
</asp:Content>
