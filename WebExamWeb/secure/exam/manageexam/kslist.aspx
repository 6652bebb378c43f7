<%@ Page Language="C#" MasterPageFile="~/Page.Master" Inherits="WebExam.Web.examuserlist" Title="考生名单" %>
<asp:Content ContentPlaceHolderID="ContentHead" runat="server">
    <script type="text/javascript">
        function submitIp() {
            var ok = /^\d{1,3}(\.\d{1,3}){3}$/;
            if (!ok.test($('[name=ip1]').val()) || !ok.test($('[name=ip2]').val())) { alert('请输入正确的 IP 地址。'); return false; }
            return true;
        }
        function filter() { window.open('examinee_filter.aspx?toexam=' + encodeURIComponent($('#examId').text()), 'filter', 'width=600,height=500'); }
    </script>
</asp:Content>
<asp:Content ContentPlaceHolderID="mainCopy" runat="server">
    <h2>考试 <span id="examId"><asp:Label ID="Lbl_examid" runat="server" /></span> 的考生</h2>
    <asp:DataGrid ID="DataGriduser" runat="server" AutoGenerateColumns="false" DataKeyField="userId">
        <Columns>
            <asp:TemplateColumn><ItemTemplate><input type="checkbox" name="select" value="<%# Eval("userId") %>" /></ItemTemplate></asp:TemplateColumn>
            <asp:BoundColumn DataField="userId" HeaderText="用户名" />
            <asp:BoundColumn DataField="userName" HeaderText="姓名" />
            <asp:BoundColumn DataField="departName" HeaderText="部门" />
            <asp:BoundColumn DataField="ip1" HeaderText="IP 从" />
            <asp:BoundColumn DataField="ip2" HeaderText="IP 到" />
            <asp:BoundColumn DataField="submitTime" HeaderText="交卷时间" DataFormatString="{0:yyyy-MM-dd HH:mm}" />
            <asp:BoundColumn DataField="score" HeaderText="成绩" />
            <asp:ButtonColumn CommandName="addscore" Text="人工评分" />
            <asp:ButtonColumn CommandName="ChangeMachine" Text="改机器" />
        </Columns>
    </asp:DataGrid>
    <we:PageNumbersPager ID="PageNumbersPager1" runat="server" />
    <p>选中的考生：<asp:ImageButton ID="btndel" runat="server" AlternateText="删除" ImageUrl="~/images/delete.svg" />
        <asp:ImageButton ID="btnreexam" runat="server" AlternateText="重新考试" ImageUrl="~/images/reexam.svg" />
        <asp:ImageButton ID="ImageButton1" runat="server" AlternateText="打印" ImageUrl="~/images/print.svg" />
        <a href="javascript:filter()">按以前的成绩加考生</a></p>
    <fieldset><legend>加考生</legend>
        <p>用户名（以逗号分隔）：<input name="addUsersBox" /></p>
        <p>部门编号：<input name="addPartBox" value="-1" /> 部门及其下级部门编号：<input name="addSubPartBox" value="-1" />（-1 为不用）</p>
        <p><asp:Button ID="btnaddUserFromDepart" runat="server" Text="加入" /></p>
        <p>用户组编号（以逗号分隔）：<input name="addusers" /> <asp:Button ID="BtnadduserFromgroup" runat="server" Text="加入用户组" /></p>
    </fieldset>
    <fieldset><legend>考试机器</legend>
        <p>IP 从 <input name="ip1" /> 到 <input name="ip2" />
            <label><input type="radio" name="range" value="1" checked="checked" />全部考生</label>
            <label><input type="radio" name="range" value="0" />选中的考生</label>
            <asp:Button ID="BtnIp" runat="server" Text="设置" /></p>
        <p>“改机器”：<label><input type="radio" name="changeM" value="1" checked="checked" />不限</label>
            <label><input type="radio" name="changeM" value="2" />IP 从 <input name="ip3" /> 到 <input name="ip4" /></label>
            <label><input type="radio" name="changeM" value="3" />只用 <input name="ip5" /></label></p>
    </fieldset>
</asp:Content>
