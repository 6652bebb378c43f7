<%@ Page Language="C#" Inherits="WebExam.Web.newUsers" %>
<%@ Register Src="~/WebControls/WebMsg.ascx" TagName="WebMsg" TagPrefix="uc" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>批量添加用户 - 网络考试系统</title>
    <link href="/css/site.css" rel="stylesheet" type="text/css" />
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <uc:WebMsg ID="WebMsg1" runat="server" />
        <h2>批量添加用户</h2>
        <p>部门：<asp:Label ID="L_fullPartName" runat="server" /></p>
        <p>有效期：<asp:DropDownList ID="DDL_lifeDate" runat="server" onchange="document.getElementById('DDL_len').style.display = this.value == 'l' ? 'none' : '';">
                <asp:ListItem Value="l" Text="长期" />
                <asp:ListItem Value="y" Text="年" />
                <asp:ListItem Value="m" Text="月" />
                <asp:ListItem Value="d" Text="天" />
            </asp:DropDownList>
            <asp:DropDownList ID="DDL_len" runat="server" ClientIDMode="Static" /></p>
        <asp:UpdatePanel ID="UpdatePanel1" runat="server"><ContentTemplate>
        <p>用户名前缀：<asp:TextBox ID="TB_userId" runat="server" />
            <asp:RequiredFieldValidator ID="RequiredFieldValidator2" runat="server" ControlToValidate="TB_userId" ErrorMessage="请输入用户名前缀" />
            <asp:CustomValidator ID="CustomValidatorUserId" runat="server" ControlToValidate="TB_userId" ClientValidationFunction="validateUserIdPrefix" ErrorMessage="只能由字母、数字和下划线组成" /></p>
        </ContentTemplate></asp:UpdatePanel>
        <script type="text/javascript">
            function validateUserIdPrefix(source, args) { args.IsValid = /^[A-Za-z0-9_]+$/.test(args.Value); }
        </script>
        <p>编号从 <asp:TextBox ID="TB_start" runat="server" Columns="6" />
            <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="TB_start" ErrorMessage="请输入起始编号" />
            到 <asp:TextBox ID="TB_end" runat="server" Columns="6" />
            <asp:RequiredFieldValidator ID="RequiredFieldValidator4" runat="server" ControlToValidate="TB_end" ErrorMessage="请输入结束编号" />
            <asp:CompareValidator ID="CompareValidator1" runat="server" ControlToValidate="TB_end" ControlToCompare="TB_start" Operator="GreaterThanEqual" Type="Integer" ErrorMessage="结束编号不能小于起始编号" /></p>
        <p>密码：<asp:TextBox ID="TB_password" runat="server" />
            <asp:RequiredFieldValidator ID="RequiredFieldValidator3" runat="server" ControlToValidate="TB_password" ErrorMessage="请输入密码" /></p>
        <p>性别：<asp:RadioButtonList ID="gender" runat="server" RepeatDirection="Horizontal" RepeatLayout="Flow">
                <asp:ListItem Value="1" Text="男" />
                <asp:ListItem Value="0" Text="女" />
            </asp:RadioButtonList>
            <asp:RequiredFieldValidator ID="RequiredFieldValidator9" runat="server" ControlToValidate="gender" ErrorMessage="请选择性别" /></p>
        <p><asp:Button ID="Btn_save" runat="server" Text="添加" /></p>
        <p>已添加的用户：<br /><asp:TextBox ID="TextBox1" runat="server" TextMode="MultiLine" Rows="6" Columns="60" /></p>
    </form>
</body>
</html>
