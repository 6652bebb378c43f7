<%@ Page Language="C#" MasterPageFile="~/Page.Master" Inherits="WebExam.Web.cms_sdmin_editonline" Title="写文章" ValidateRequest="false" %>
<asp:Content ContentPlaceHolderID="mainCopy" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server" />
    <telerik:RadWindowManager ID="RadWindowManager1" runat="server">
        <Windows>
            <telerik:RadWindow ID="DialogWindow" runat="server" NavigateUrl="~/secure/serverFiles/getFiles.aspx?path=%5c" Width="760" Height="520" />
        </Windows>
    </telerik:RadWindowManager>
    <script type="text/javascript">
        // 服务器文件窗口（getFiles.aspx 的“插入”）把选中文件的网址插到正文末尾：图片为 img，其余为链接。
        function insertFile(url) {
            var t = document.getElementById('newscontent');
            t.value += /\.(gif|jpe?g|png|bmp)$/i.test(url) ? '<img src="' + url + '" />' : '<a href="' + url + '">' + url + '</a>';
        }
    </script>
    <h2>写文章</h2>
    <p>栏目：<asp:Label ID="L_subject" runat="server" /></p>
    <p>标题：<asp:TextBox ID="newstitle" runat="server" Columns="60" />
        <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="newstitle" ErrorMessage="请输入标题" /></p>
    <p>正文（HTML）：<a href="#" onclick="radopen(null, 'DialogWindow'); return false;">插入服务器上的文件</a>
        <asp:RequiredFieldValidator ID="RequiredFieldValidator2" runat="server" ControlToValidate="newscontent" ErrorMessage="请输入正文" /><br />
        <asp:TextBox ID="newscontent" runat="server" TextMode="MultiLine" Rows="20" Columns="80" ClientIDMode="Static" /></p>
    <p><asp:Button ID="Btnadd" runat="server" Text="保存" /> <a href="myArticle.aspx">我的文章</a></p>
</asp:Content>
