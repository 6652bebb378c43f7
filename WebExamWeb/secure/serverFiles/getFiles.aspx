<%@ Page Language="C#" Inherits="WebExam.Web.secure_serverFiles_getFiles" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>服务器文件</title>
    <link href="/css/site.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript" src="/js/jquery.min.js"></script>
    <script type="text/javascript" src="/js/site.js"></script>
    <script type="text/javascript" src="/js/tree.js"></script>
    <script type="text/javascript">
        // 选中的第一个文件的网址交给打开本窗口的页面（写文章页的 insertFile）。
        function pasteFile() {
            var f = $('input[name=tb_data]:checked').first().val();
            if (!f || !window.opener || !window.opener.insertFile) return;
            window.opener.insertFile($('#rootPath').val() + f);
            window.close();
        }
    </script>
</head>
<body>
    <form id="form1" runat="server" enctype="multipart/form-data">
        <div id="folders" style="float:left; width:200px"></div>
        <div style="margin-left:220px">
            <h3>文件夹：<asp:Literal ID="Literal1" runat="server" /></h3>
            <input type="hidden" id="rootPath" runat="server" />
            <asp:Repeater ID="Repeater1" runat="server">
                <ItemTemplate><div><input type="checkbox" name="tb_data" value='<%# HttpUtility.HtmlAttributeEncode((string)Container.DataItem) %>' />
                    <a href='<%# HttpUtility.HtmlAttributeEncode(rootPath.Value + Container.DataItem) %>' target="_blank"><%# HttpUtility.HtmlEncode((string)Container.DataItem) %></a></div></ItemTemplate>
            </asp:Repeater>
            <p>新文件名：<input type="text" name="tb_newFileName" />
                <input type="submit" id="btn_reName" runat="server" value="改名" causesvalidation="false" />
                <input type="submit" id="deleteFilesButton" runat="server" value="删除" causesvalidation="false" onclick="return confirmdel();" />
                <input type="button" id="btn_paste" runat="server" value="插入" onclick="pasteFile()" /></p>
            <p>上传：<asp:FileUpload ID="FileUpload1" runat="server" />
                <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="FileUpload1" ValidationGroup="upload" ErrorMessage="请选择文件" />
                保存为：<asp:TextBox ID="TB_upFileName" runat="server" />（不填则用原名）
                <asp:Button ID="btn_upload" runat="server" Text="上传" ValidationGroup="upload" />
                <asp:Label ID="L_msg" runat="server" /></p>
        </div>
        <script type="text/javascript">
            xmlTree('#folders', 'getFolderChildren.aspx', '1', function (id) { location = 'getFiles.aspx?path=' + id; });
        </script>
    </form>
</body>
</html>
