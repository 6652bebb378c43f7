<%@ Page Language="C#" MasterPageFile="~/Page.Master" Inherits="WebExam.Web.secure_onlysystem_config" Title="系统设置" %>
<asp:Content ContentPlaceHolderID="mainCopy" runat="server">
    <h2>系统设置</h2>
    <h3>邮件服务器</h3>
    <p>服务器（地址:端口）：<asp:TextBox ID="TB_mailServer" runat="server" />
        <asp:RequiredFieldValidator ID="RequiredFieldValidator2" runat="server" ControlToValidate="TB_mailServer" ValidationGroup="mail" ErrorMessage="请输入邮件服务器" /></p>
    <p>账号：<asp:TextBox ID="TB_userId" runat="server" />
        <asp:RequiredFieldValidator ID="RequiredFieldValidator3" runat="server" ControlToValidate="TB_userId" ValidationGroup="mail" ErrorMessage="请输入账号" /></p>
    <p>密码：<asp:TextBox ID="TB_password" runat="server" TextMode="Password" />（不填则不改）
        <asp:RequiredFieldValidator ID="RequiredFieldValidator4" runat="server" ControlToValidate="TB_password" ValidationGroup="mail" ErrorMessage="请输入密码" /></p>
    <p>发件人：<asp:TextBox ID="TB_send" runat="server" />
        <asp:RequiredFieldValidator ID="RequiredFieldValidator5" runat="server" ControlToValidate="TB_send" ValidationGroup="mail" ErrorMessage="请输入发件人" /></p>
    <p><asp:Button ID="Btn_test" runat="server" Text="发测试邮件给发件人" ValidationGroup="mail" />
        <asp:Button ID="Btn_saveEmail" runat="server" Text="保存" ValidationGroup="mail" />
        <asp:Label ID="L_msg" runat="server" /></p>
    <h3>加密锁端口</h3>
    <p>端口：<asp:TextBox ID="TB_port" runat="server" />
        <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="TB_port" ValidationGroup="port" ErrorMessage="请输入端口" />
        <asp:RangeValidator ID="RangeValidator1" runat="server" ControlToValidate="TB_port" ValidationGroup="port" Type="Integer" MinimumValue="1" MaximumValue="65535" ErrorMessage="端口应在 1 到 65535 之间" />
        <asp:Button ID="Btn_saveLockPort" runat="server" Text="保存" ValidationGroup="port" /></p>
    <h3>许可文件</h3>
    <p><asp:FileUpload ID="Fpath" runat="server" />
        <asp:RequiredFieldValidator ID="RequiredFieldValidator6" runat="server" ControlToValidate="Fpath" ValidationGroup="licence" ErrorMessage="请选择文件" />
        <asp:Button ID="Button2" runat="server" Text="上传" ValidationGroup="licence" /></p>
</asp:Content>
