<%@ Page Language="C#" Inherits="WebExam.Web.apyj" %>
<!DOCTYPE html>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>分配阅卷</title>
    <link href="/css/site.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript" src="/js/jquery.min.js"></script>
    <script type="text/javascript">
        // 要阅的试题（checkGroupXML.aspx）各选一个阅卷组（字段 keyid_<c|e><试题编号>）；各组的阅卷人（字段 ul_<组号>，以逗号分隔），
        // 原有的分配（groupassign.aspx）与阅卷人（groupmem.aspx）先填入。
        var groups = 3, qs = location.search.replace(/&.*$/, '');
        function btnconfirm_onclick() {
            if (!$('[name^=keyid_]').length) { alert('没有要阅的试题。'); return false; }
            return true;
        }
        $(function () {
            for (var g = 1; g <= groups; g++) $('#groups').append('<p>第 ' + g + ' 组阅卷人（用户名，以逗号分隔）：<input name="ul_' + g + '" size="60" /></p>');
            $.when($.get('checkGroupXML.aspx' + qs, null, null, 'xml'), $.get('groupassign.aspx' + qs, null, null, 'xml'), $.get('groupmem.aspx' + qs, null, null, 'xml')).done(function (t, a, m) {
                $(t[0]).find('test').each(function () {
                    var c = $(this).attr('class'), id = $(this).attr('keyId'), sel = $('<select/>').attr('name', 'keyid_' + c + id);
                    for (var g = 1; g <= groups; g++) sel.append($('<option/>').val(g).text('第 ' + g + ' 组'));
                    sel.val($(a[0]).find('test[class="' + c + '"][keyId="' + id + '"]').attr('group') || '1');
                    $('<tr/>').append($('<td/>').text(c === 'c' ? '填空题' : '问答题'), $('<td/>').text($(this).text()), $('<td/>').text($(this).attr('score')), $('<td/>').append(sel)).appendTo('#tests');
                });
                $(m[0]).find('checker_group').each(function () {
                    var box = $('[name=ul_' + $(this).find('groupNo').text() + ']');
                    box.val((box.val() ? box.val() + ',' : '') + $(this).find('checker').text());
                });
            });
        });
    </script>
</head>
<body>
    <form id="form1" runat="server">
    <h2>分配阅卷</h2>
    <table id="tests"><tr><th>题型</th><th>题目</th><th>分数</th><th>阅卷组</th></tr></table>
    <div id="groups"></div>
    <p><asp:Button ID="btnconfirm" runat="server" Text="确定" /></p>
    </form>
</body>
</html>
