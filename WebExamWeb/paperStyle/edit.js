// 编辑试卷（loadpaper.aspx?paperid=N&edit=1 的样子所用）：每次修改交给 savepaper.aspx 用到试卷上并保存，然后重新显示保存后的试卷。
// 打开的窗口（从题库添加、随机抽题、编辑文字、编辑答案）用 opener.paperEdit(修改) 交回修改。subjectId 由样子给出。
var paperid = (/[?&]paperid=([^&]*)/.exec(location.search) || [])[1], editDir = '/secure/exam/editpaper/';

function paperEdit(fields) {
    var body = [], x = new XMLHttpRequest();
    for (var name in fields) body.push(name + '=' + encodeURIComponent(fields[name] == null ? '' : fields[name]));
    x.open('POST', editDir + 'savepaper.aspx?paperid=' + paperid);
    x.setRequestHeader('Content-Type', 'application/x-www-form-urlencoded');
    x.onload = function () { if (x.responseText == 'ok') location.reload(); else alert(x.responseText); };
    x.send(body.join('&'));
}
function openWin(url) { window.open(editDir + url, '_blank', 'width=800,height=600'); }
function addTheme(parent) {
    paperEdit({ op: 'addTheme', theme: parent, 'class': document.getElementById('newClass' + parent).value,
                explication: document.getElementById('newExplication' + parent).value });
}
function addFromStore(theme, tx) { openWin('addFromStore.aspx?subjectid=' + subjectId + '&tx=' + tx + '&theme=' + theme); }
function ranTest(theme, tx) { openWin('ranTest.aspx?subjectid=' + subjectId + '&tx=' + tx + '&sfe=1&level=-1&kp=&total=1&theme=' + theme); }
function editText(theme, test) { openWin('editpaper2.aspx?id=' + paperid + '&theme=' + theme + '&test=' + test); }
function editKey(test) { openWin('keypaper2.aspx?paperid=' + paperid + '&test=' + test); }
function removeItem(op, theme, test) { if (confirm('确定要删除吗？')) paperEdit({ op: op, theme: theme, test: test }); }
