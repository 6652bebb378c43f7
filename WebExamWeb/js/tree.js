// 树菜单：读 dhtmlxTree 格式的 XML（<tree id><item id text child>…</tree>，item 可层层嵌套），显示在 box 中。
// 顶层读 url（rootId 不为 null 时加 ?id=rootId）；child 不为 0 的节点第一次点开时读 childrenUrl（不给时为 url）加 ?id=节点编号。
// 点一个节点时调用 onSelect(编号, 名称)；给了 label(编号, 名称) 时，节点后接它返回的 HTML。
function xmlTree(box, url, rootId, onSelect, childrenUrl, label) {
    function load(ul, src, id) {
        $.get(src + (id === null ? '' : (src.indexOf('?') < 0 ? '?' : '&') + 'id=' + id), function (xml) {
            add(ul, $(xml).children('tree').children('item'));
        }, 'xml');
    }
    function add(ul, items) {
        items.each(function () {
            var it = $(this), li = $('<li/>').appendTo(ul), sub = $('<ul/>');
            $('<a href="#"/>').text(it.attr('text')).appendTo(li).click(function () {
                $(box).find('a').css('font-weight', '');
                $(this).css('font-weight', 'bold');
                if (it.attr('child') && it.attr('child') !== '0' && !sub.parent().length) load(sub.appendTo(li), childrenUrl || url, it.attr('id'));
                if (onSelect) onSelect(it.attr('id'), it.attr('text'));
                return false;
            });
            if (label) li.append(' ' + label(it.attr('id'), it.attr('text')));
            if (it.children('item').length) add(sub.appendTo(li), it.children('item'));
        });
    }
    load($('<ul/>').appendTo($(box).empty()), url, rootId);
}
