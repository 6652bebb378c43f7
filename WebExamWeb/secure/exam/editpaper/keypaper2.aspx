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
        <div id="blanks"></div>
        <p><button type="button" onclick="done()">确定</button></p>
    </form>
    <script type="text/javascript">
        // 试题 ?test= 的答案：读出试卷 ?paperid= 的答案文件（loadpaperkey.aspx）中的，确定时交给打开本窗口的编辑页，然后关闭。
        // 填空题的答案每空一个子答案（key 中的 key）：每空一个输入框，交回子答案的 XML。
        var q = function (name) { return (new RegExp('[?&]' + name + '=([^&]*)').exec(location.search) || [])[1] || ''; };
        var key, blanks = [];
        var x = new XMLHttpRequest();
        x.open('GET', 'loadpaperkey.aspx?paperid=' + q('paperid'));
        x.onload = function () {
            var keys = x.responseXML ? x.responseXML.documentElement.childNodes : [];
            for (var i = 0; i < keys.length; i++)
                if (keys[i].nodeName == 'key' && keys[i].getAttribute('id') == q('test')) key = keys[i];
            if (!key) return;
            blanks = Array.prototype.filter.call(key.getElementsByTagName('key'), function (k) { return k.getElementsByTagName('key').length == 0; });
            document.getElementById('key').value = key.textContent;
            document.getElementById('key').hidden = blanks.length > 0;
            blanks.forEach(function (b, i) {
                var p = document.getElementById('blanks').appendChild(document.createElement('p'));
                p.textContent = '第' + (i + 1) + '空 ';
                p.appendChild(document.createElement('input')).value = b.textContent;
            });
        };
        x.send();
        function done() {
            var inputs = document.getElementById('blanks').getElementsByTagName('input'), value = document.getElementById('key').value;
            blanks.forEach(function (b, i) { b.textContent = inputs[i].value; });
            if (blanks.length) value = Array.prototype.map.call(key.childNodes, function (n) { return new XMLSerializer().serializeToString(n); }).join('');
            opener.paperEdit({ op: 'key', test: q('test'), key: value });
            window.close();
        }
    </script>
</body>
</html>
