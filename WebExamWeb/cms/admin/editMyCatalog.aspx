<%@ Page Language="C#" Inherits="WebExam.Web.cms_admin_editMyCatalog" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>我的栏目</title>
    <link href="/css/site.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript" src="/js/jquery.min.js"></script>
    <script type="text/javascript" src="/js/site.js"></script>
    <script type="text/javascript" src="/js/tree.js"></script>
</head>
<body>
    <form id="form1" runat="server">
        <h2>我的栏目</h2>
        <div id="catalog"></div>
        <input type="hidden" id="selectedId" name="selectedId" />
        <p>选中的栏目：<span id="selectedName">（无，新栏目加在顶层）</span>
            <a id="write" href="#" style="display:none">在此栏目写文章</a></p>
        <p>名称：<input type="text" name="newName" />
            <asp:Button ID="Btn_add" runat="server" Text="添加栏目" />
            <asp:Button ID="Btn_rename" runat="server" Text="改名" />
            <asp:Button ID="Btn_delete" runat="server" Text="删除" OnClientClick="return confirmdel();" /></p>
        <p><a href="myArticle.aspx">我的文章</a></p>
        <script type="text/javascript">
            xmlTree('#catalog', 'myCatalog.aspx', null, function (id, text) {
                $('#selectedId').val(id);
                $('#selectedName').text(text);
                $('#write').attr('href', 'editonline.aspx?catalogId=' + id).show();
            });
        </script>
    </form>
</body>
</html>
