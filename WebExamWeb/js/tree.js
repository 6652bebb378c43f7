// 树菜单：读 dhtmlxTree 格式的 XML（<tree id="…"><item id="…" text="…" child="下级数" /></tree>）。
// xmlTree(ul, url, childrenUrl, label)：把 url 给出的节点放进 ul；有下级的节点点“+”时读 childrenUrl + 节点编号；
// label(id, text) 给出节点显示的 HTML（text 已转义）。
function xmlTree(ul, url, childrenUrl, label) {
    var req = new XMLHttpRequest();
    req.open('GET', url);
    req.onload = function () {
        var items = new DOMParser().parseFromString(req.responseText, 'text/xml').getElementsByTagName('item');
        for (var i = 0; i < items.length; i++) addNode(items[i]);
    };
    req.send();
    function addNode(item) {
        var li = document.createElement('li'), id = item.getAttribute('id'), span = document.createElement('span');
        span.textContent = item.getAttribute('text');
        if (Number(item.getAttribute('child')) > 0) {
            var plus = document.createElement('a'), sub = null;
            plus.href = '#';
            plus.textContent = '+';
            plus.onclick = function () {
                if (!sub) {
                    sub = document.createElement('ul');
                    li.appendChild(sub);
                    xmlTree(sub, childrenUrl + id, childrenUrl, label);
                } else {
                    sub.style.display = sub.style.display == 'none' ? '' : 'none';
                }
                plus.textContent = sub.style.display == 'none' ? '+' : '-';
                return false;
            };
            li.appendChild(plus);
            li.appendChild(document.createTextNode(' '));
        }
        li.insertAdjacentHTML('beforeend', label(id, span.innerHTML));
        ul.appendChild(li);
    }
}
