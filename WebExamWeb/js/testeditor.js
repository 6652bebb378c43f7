// 试题编辑页的脚本。编辑页在题库页（secure/storage/edit.aspx）左边的框架中打开，
// 服务器登记的 _para 给出：[0] 试题列表所在的框架；修改已有试题时还有 [1] 难度、[2] 知识点编号（逗号分开）、
// [3] 题目文字、[4] 分值或答案、[5] 满分，以及注释（多选题在 [7]，其他在 [6]）。
// 保存时把试题写入列表页的隐藏字段（T_note、T_test……），再按下列表页的 Btn_edit 由它保存。
var testEditor = (function () {
    var type;
    function $id(id) { return document.getElementById(id); }
    function val(id) { return $id(id).value; }
    function set(id, v) { if ($id(id) && v !== undefined && v !== null) $id(id).value = v; }
    // 分值下拉框的值："1.0000" 与选项 "1" 相同
    function setScore(id, v) { if (v !== undefined && v !== null) set(id, String(Number(v))); }

    // 各种试题：列表页的字段 ← 编辑页的元素
    var fields = {
        a: { T_test: 'test', T_xxa: 'xxA', T_xxb: 'xxB', T_xxc: 'xxC', T_xxd: 'xxD', T_xxe: 'xxE', T_xxf: 'xxF',
             T_sa: 'D_A', T_sb: 'D_B', T_sc: 'D_C', T_sd: 'D_D', T_se: 'D_E', T_sf: 'D_F' },
        b: { T_test: 'test', T_xxa: 'xxA', T_xxb: 'xxB', T_xxc: 'xxC', T_xxd: 'xxD', T_xxe: 'xxE', T_xxf: 'xxF',
             T_ka: 'TB_k1', T_kb: 'TB_k2', T_kc: 'TB_k3', T_kd: 'TB_k4', T_sa: 'D_A', T_sb: 'D_B', T_sc: 'D_C', T_sd: 'D_D', T_so: 'D_other' },
        c: { T_test: 'test', T_k0: 'k0', T_k1: 'k1', T_k2: 'k2' },
        d: { T_test: 'test', T_SY: 'D_SY', T_SN: 'D_SN' },
        e: { T_test: 'test', T_key: 'key' },
        f: { T_xxa: 'xxA', T_xxb: 'xxB', T_xxc: 'xxC', T_xxd: 'xxD', T_sa: 'D_A', T_sb: 'D_B', T_sc: 'D_C', T_sd: 'D_D' }
    };
    // 必填的元素；oneOf 中至少一个须不为空或不为 0
    var required = { a: ['test', 'xxA', 'xxB'], b: ['test', 'xxA', 'xxB'], c: ['test', 'k0'], d: ['test'], e: ['test', 'key'], f: ['xxA', 'xxB'] };
    var oneOf = { a: ['D_A', 'D_B', 'D_C', 'D_D', 'D_E', 'D_F'], b: ['TB_k1', 'TB_k2', 'TB_k3', 'TB_k4'], f: ['D_A', 'D_B', 'D_C', 'D_D'] };

    function testId() {
        var m = /[?&]testid=(\d+)/i.exec(location.search);
        return m ? m[1] : '0';
    }

    // 填空题的答案 XML（KeyPaperSystem 的 key）还原为三个输入框（空格分开的各空答案，@0、@1 代表第一、二组）与每空的分值
    function fillKeys(xml) {
        var doc = new DOMParser().parseFromString(xml, 'text/xml'), groups = [];
        function keys(el) {
            var r = [];
            for (var n = el.firstChild; n; n = n.nextSibling) if (n.nodeName == 'key') r.push(n);
            return r;
        }
        function tokens(el, top) {
            var out = [];
            keys(el).forEach(function (k) {
                var t = k.textContent;
                if (keys(k).length > 0) {
                    // 外层的组先占序号，里层的组（组中的 @0、@1）排在它后面
                    var i = groups.push('') - 1, s = tokens(k, false), j = groups.indexOf(s);
                    if (j >= 0 && j != i) { groups.pop(); i = j; } else groups[i] = s;
                    t = '@' + i;
                }
                if (top) k.getAttribute('for').split(',').forEach(function (p) { out[Number(p)] = t; });
                else out.push(t);
            });
            return out.join(' ');
        }
        set('k0', tokens(doc.documentElement, true));
        set('TB_score', keys(doc.documentElement)[0].getAttribute('score'));
        set('k1', groups[0] || '');
        set('k2', groups[1] || '');
    }

    function load(t) {
        type = t;
        if (typeof _para == 'undefined' || _para[1] === undefined) return;
        var text = _para[3], score = _para[4], i;
        set('DDLdi', _para[1]);
        var kps = ',' + _para[2] + ',', lb = $id('LB_keyPoint');
        for (i = 0; i < lb.options.length; i++) lb.options[i].selected = kps.indexOf(',' + lb.options[i].value + ',') >= 0;
        set('TB_score', _para[5]);
        set('TB_note', t == 'b' ? _para[7] : _para[6]);
        var letters = 'ABCDEF';
        if (t == 'a' || t == 'b') {
            set('test', text[0]);
            for (i = 0; i < 6; i++) set('xx' + letters[i], text[i + 1]);
            $id('plain').checked = text[7];
        }
        if (t == 'a') for (i = 0; i < 6; i++) setScore('D_' + letters[i], score[i]);
        if (t == 'b') {
            setScore('D_other', score[4]);
            for (i = 0; i < 4; i++) { setScore('D_' + letters[i], score[i]); set('TB_k' + (i + 1), _para[6][i]); }
        }
        if (t == 'f') {
            for (i = 0; i < 4; i++) { set('xx' + letters[i], text[i]); setScore('D_' + letters[i], score[i]); }
            $id('plain').checked = text[4];
        }
        if (t == 'c' || t == 'd') { set('test', text[0]); $id('plain').checked = text[1]; }
        if (t == 'c') fillKeys(score);
        if (t == 'd') { setScore('D_SY', score[0]); setScore('D_SN', score[1]); }
        if (t == 'e') { set('test', text[0]); set('key', text[1]); $id('plain').checked = text[2]; }
    }

    function save() {
        var i, f;
        for (i = 0; i < required[type].length; i++) {
            if (val(required[type][i]).replace(/\s/g, '') == '') { alert('请填写全部必填的内容。'); $id(required[type][i]).focus(); return; }
        }
        if (oneOf[type] && !oneOf[type].some(function (id) { var v = val(id); return v != '' && Number(v) != 0; })) {
            alert(type == 'b' ? '请至少填写一个答案。' : '请至少给一个选项分值。');
            return;
        }
        var list = _para[0].document, kp = [], lb = $id('LB_keyPoint');
        for (i = 0; i < lb.options.length; i++) if (lb.options[i].selected) kp.push(lb.options[i].value);
        var values = { T_note: val('TB_note'), T_score: val('TB_score'), T_plain: $id('plain').checked ? '1' : '0', T_levle: val('DDLdi'),
                       T_kp1: kp.join(','), T_kp2: '', T_insert: testId() > 0 ? '0' : '1', T_testId: testId() };
        for (f in fields[type]) values[f] = val(fields[type][f]);
        for (f in values) list.getElementsByName(f)[0].value = values[f];
        list.getElementById('Btn_edit').click();
    }

    return { load: load, save: save };
})();
