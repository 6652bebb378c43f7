// 站点脚本：后台代码输出的脚本所调用的函数。

// 显示消息；关闭后执行 onClose（如跳转）。
function __message(text, onClose) {
    alert(text);
    if (onClose) onClose();
}

// 删除前确认。
function confirmdel() {
    return confirm('确定要删除吗？');
}
