<%@ Page Language="C#" Inherits="WebExam.Web.exam_editpaper_addFromStore" %>
<!DOCTYPE html>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>从题库添加试题</title>
    <link href="/css/site.css" rel="stylesheet" type="text/css" />
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <telerik:RadSplitter ID="RadSplitter1" runat="server" Width="100%" Height="600px">
            <telerik:RadPane ID="LeftPane" runat="server" Width="120px">
                <ul id="types"></ul>
                <script type="text/javascript">
                    // 左边是六种试题，右边是所选科目（?subjectid=）中这种试题的列表。
                    var m = /[?&]subjectid=([^&]*)/i.exec(location.search), s = m ? m[1] : '';
                    var lists = [['paper_lista.aspx', '单选题'], ['paper_listb.aspx', '多选题'], ['paper_list.aspx', '填空题'],
                                 ['paper_listd.aspx', '判断题'], ['paper_liste.aspx', '问答题'], ['paper_listf.aspx', '选择题']];
                    for (var i = 0; i < lists.length; i++)
                        document.getElementById('types').innerHTML += '<li><a target="tests" href="' + lists[i][0] + '?subjectid=' + s + '">' + lists[i][1] + '</a></li>';
                </script>
            </telerik:RadPane>
            <telerik:RadSplitBar ID="Radsplitbar2" runat="server" />
            <telerik:RadPane ID="testsPane" runat="server"><iframe name="tests" style="width:100%;height:100%;border:0"></iframe></telerik:RadPane>
        </telerik:RadSplitter>
    </form>
</body>
</html>
