// 站点脚本：后台代码输出的脚本所调用的函数。

// 在页面上的消息框中显示消息（text 是 HTML，其中的链接可以点）；按“确定”关闭后执行 onClose（如跳转）。
function __message(text, onClose) {
    var box = document.createElement('div');
    box.className = 'message';
    box.innerHTML = '<div></div><p><button type="button">确定</button></p>';
    box.firstChild.innerHTML = text;
    box.getElementsByTagName('button')[0].onclick = function () {
        box.parentNode.removeChild(box);
        if (onClose) onClose();
    };
    document.body.appendChild(box);
}

// 删除前确认。
function confirmdel() {
    return confirm('确定要删除吗？');
}
