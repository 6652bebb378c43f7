<%@ Page Language="C#" Inherits="WebExam.Web.storage_edit" %>
<!DOCTYPE html>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>题库</title>
    <link href="/css/site.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript">
        // 标签 a…f 各是一种试题：右边的框架（frames[1]）是其列表，左边的框架（frames[0]）是其编辑页。
        var lists = { a: 'lista.aspx', b: 'listb.aspx', c: 'listc.aspx', d: 'listd.aspx', e: 'liste.aspx', f: 'listf.aspx' };
        var editors = { a: '../editpaper/edittest.aspx', b: '../editmultest.aspx', c: '../editfilltest.aspx',
                        d: '../editJudgetest.aspx', e: '../editAnswertest.aspx', f: '../../editchoicetest.aspx' };
        var current = 'a';
        function query(name) {
            var m = new RegExp('[?&]' + name + '=([^&]*)', 'i').exec(location.search);
            return m ? m[1] : '';
        }
        function showList(type) {
            current = type;
            closeEditor();
            frames[1].location = lists[type] + '?subjectid=' + query('subjectId');
        }
        // 打开编辑页：testId 为 0 时添加试题
        function openEditor(testId) {
            frames[0].location = editors[current] + '?subjectid=' + query('subjectId') + (testId > 0 ? '&testid=' + testId : '');
            document.getElementById('LeftPane').style.display = '';
        }
        function closeEditor() {
            document.getElementById('LeftPane').style.display = 'none';
        }
        window.onload = function () {
            var type = query('class');
            if (lists[type] && type != 'a') showList(type);
        };
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <telerik:RadTabStrip ID="RadTabStrip1" runat="server">
            <Tabs>
                <telerik:RadTab Text="单选题" NavigateUrl="javascript:showList('a')" />
                <telerik:RadTab Text="多选题" NavigateUrl="javascript:showList('b')" />
                <telerik:RadTab Text="填空题" NavigateUrl="javascript:showList('c')" />
                <telerik:RadTab Text="判断题" NavigateUrl="javascript:showList('d')" />
                <telerik:RadTab Text="问答题" NavigateUrl="javascript:showList('e')" />
                <telerik:RadTab Text="选择题" NavigateUrl="javascript:showList('f')" />
            </Tabs>
        </telerik:RadTabStrip>
        <telerik:RadSplitter ID="RadSplitter1" runat="server" Height="640px" Width="100%">
            <telerik:RadPane ID="LeftPane" runat="server" Width="480px" ContentUrl="about:blank" />
            <telerik:RadSplitBar ID="Radsplitbar2" runat="server" />
            <telerik:RadPane ID="testsPane" runat="server" ContentUrl="about:blank" />
        </telerik:RadSplitter>
    </form>
</body>
</html>
