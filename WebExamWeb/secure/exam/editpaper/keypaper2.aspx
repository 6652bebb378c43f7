<%@ Page Language="C#" Inherits="WebExam.Web.exam_editpaper_keypaper2" %>
<!DOCTYPE html>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>答案</title>
    <link href="/css/site.css" rel="stylesheet" type="text/css" />
</head>
<body>
    <form id="form1" runat="server">
        <h3>答案</h3>
        <textarea id="key" name="key" rows="10" cols="60"></textarea>
        <p><button type="button" onclick="done()">确定</button></p>
    </form>
    <script type="text/javascript">
        // 试题 ?test= 的答案：读出试卷 ?paperid= 的答案文件（loadpaperkey.aspx）中的，确定时交给打开本窗口的编辑页，然后关闭。
        var q = function (name) { return (new RegExp('[?&]' + name + '=([^&]*)').exec(location.search) || [])[1] || ''; };
        var x = new XMLHttpRequest();
        x.open('GET', 'loadpaperkey.aspx?paperid=' + q('paperid'));
        x.onload = function () {
            var keys = x.responseXML ? x.responseXML.documentElement.childNodes : [];
            for (var i = 0; i < keys.length; i++)
                if (keys[i].nodeName == 'key' && keys[i].getAttribute('id') == q('test')) document.getElementById('key').value = keys[i].textContent;
        };
        x.send();
        function done() {
            opener.paperEdit({ op: 'key', test: q('test'), key: document.getElementById('key').value });
            window.close();
        }
    </script>
</body>
</html>
