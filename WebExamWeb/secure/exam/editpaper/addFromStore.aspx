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
                <p>每道分数：<input id="score" value="1" size="4" /></p>
                <ul id="types"></ul>
                <script type="text/javascript">
                    // 左边是试题的种类（编辑页给出 ?tx= 时只有大题的那一种），右边是科目（?subjectid=）中这种试题的列表；
                    // 列表中“选入试卷”调用 pick，把试题加到编辑页的大题（?theme=）中。
                    function q(name) { var m = new RegExp('[?&]' + name + '=([^&]*)', 'i').exec(location.search); return m ? m[1] : ''; }
                    function pick(testId) { opener.paperEdit({ op: 'addTest', theme: q('theme'), testid: testId, score: document.getElementById('score').value }); }
                    var s = q('subjectid'), tx = q('tx');
                    var lists = [['paper_lista.aspx', '单选题'], ['paper_listb.aspx', '多选题'], ['paper_list.aspx', '填空题'],
                                 ['paper_listd.aspx', '判断题'], ['paper_liste.aspx', '问答题'], ['paper_listf.aspx', '选择题']];
                    for (var i = 0; i < lists.length; i++)
                        if (tx == '' || tx == i) document.getElementById('types').innerHTML += '<li><a target="tests" href="' + lists[i][0] + '?subjectid=' + s + '">' + lists[i][1] + '</a></li>';
                </script>
            </telerik:RadPane>
            <telerik:RadSplitBar ID="Radsplitbar2" runat="server" />
            <telerik:RadPane ID="testsPane" runat="server"><iframe name="tests" id="tests" style="width:100%;height:100%;border:0"></iframe></telerik:RadPane>
        </telerik:RadSplitter>
        <script type="text/javascript">if (tx != '') document.getElementById('tests').src = lists[tx][0] + '?subjectid=' + s;</script>
    </form>
</body>
</html>
