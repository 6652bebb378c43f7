// 树菜单：读 dhtmlxTree 格式的 XML（<tree id><item id text child>…</tree>，item 可层层嵌套），显示在 box 中。
// url 后加 ?id=rootId 读顶层（rootId 为 null 时不加）；child 不为 0 的节点第一次点开时读 url?id=节点编号。
// 点一个节点时调用 onSelect(编号, 名称)。
function xmlTree(box, url, rootId, onSelect) {
    function load(ul, id) {
        $.get(url + (id === null ? '' : (url.indexOf('?') < 0 ? '?' : '&') + 'id=' + id), function (xml) {
            add(ul, $(xml).children('tree').children('item'));
        }, 'xml');
    }
    function add(ul, items) {
        items.each(function () {
            var it = $(this), li = $('<li/>').appendTo(ul), sub = $('<ul/>');
            $('<a href="#"/>').text(it.attr('text')).appendTo(li).click(function () {
                $(box).find('a').css('font-weight', '');
                $(this).css('font-weight', 'bold');
                if (it.attr('child') && it.attr('child') !== '0' && !sub.parent().length) load(sub.appendTo(li), it.attr('id'));
                onSelect(it.attr('id'), it.attr('text'));
                return false;
            });
            if (it.children('item').length) add(sub.appendTo(li), it.children('item'));
        });
    }
    load($('<ul/>').appendTo($(box).empty()), rootId);
}
