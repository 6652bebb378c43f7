<%@ Page Language="C#" Inherits="WebExam.Web.checkpaper" %>
<!DOCTYPE html>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>阅卷</title>
    <link href="/css/site.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript">
        // 改一个考生一个空的分数：TB_check 为 "考生=空号&分数_空号&分数,考生2=…"。
        function changeScore(examinee, addr, value) {
            var box = document.getElementById('TB_check'), list = box.value ? box.value.split(',') : [], found = false;
            for (var i = 0; i < list.length; i++) {
                var eq = list[i].indexOf('=');
                if (list[i].substring(0, eq) !== examinee) continue;
                var pairs = list[i].substring(eq + 1).split('_'), hit = false;
                for (var j = 0; j < pairs.length; j++) if (pairs[j].split('&')[0] == addr) { pairs[j] = addr + '&' + value; hit = true; }
                if (!hit) pairs.push(addr + '&' + value);
                list[i] = examinee + '=' + pairs.join('_');
                found = true;
            }
            if (!found) list.push(examinee + '=' + addr + '&' + value);
            box.value = list.join(',');
        }
    </script>
</head>
<body>
    <form id="form1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server" />
    <h2>阅卷：考试 <asp:Label ID="L_examId" runat="server" /></h2>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <p>交卷 <asp:Label ID="lbtotal" runat="server" /> 份；填空题已阅 <asp:Label ID="lb_t2_checked" runat="server" /> / <asp:Label ID="lb_t2_total" runat="server" />，
                问答题已阅 <asp:Label ID="lb_t4_checked" runat="server" /> / <asp:Label ID="lb_t4_total" runat="server" />
                <asp:Label ID="lb_t11_checked" runat="server" /><asp:Label ID="lb_t11_total" runat="server" /></p>
            <p>题型：<asp:DropDownList ID="DropDownList1" runat="server" AutoPostBack="true" />
                <asp:RadioButton ID="RadioButton1" runat="server" GroupName="mode" Text="查看已阅的" AutoPostBack="true" />
                <asp:RadioButton ID="RadioButton2" runat="server" GroupName="mode" Text="领新的一批" AutoPostBack="true" Checked="true" /></p>
            <p>题目：<asp:TextBox ID="TB_test" runat="server" TextMode="MultiLine" ReadOnly="true" Rows="3" Columns="60" /><asp:Label ID="L_test" runat="server" /></p>
            <asp:GridView ID="GridView1" runat="server" AutoGenerateColumns="false">
                <Columns>
                    <asp:BoundField DataField="sn" HeaderText="序号" />
                    <asp:BoundField DataField="examineeId" HeaderText="考生" />
                    <asp:BoundField DataField="testId" HeaderText="试题" />
                    <asp:BoundField DataField="keyType" HeaderText="题型" />
                </Columns>
                <EmptyDataTemplate><p>没有要阅的答案。</p></EmptyDataTemplate>
            </asp:GridView>
            <asp:TextBox ID="TB_check" runat="server" style="display:none" />
            <p><asp:LinkButton ID="LB_pre" runat="server" Text="上一批" CausesValidation="false" /> <asp:LinkButton ID="LB_next" runat="server" Text="下一批" CausesValidation="false" />
                <asp:Button ID="Button1" runat="server" Text="保存分数" /></p>
        </ContentTemplate>
    </asp:UpdatePanel>
    <asp:UpdateProgress ID="UpdateProgress1" runat="server" AssociatedUpdatePanelID="UpdatePanel1"><ProgressTemplate>正在处理……</ProgressTemplate></asp:UpdateProgress>
    <p><a href="check2.aspx" id="mine">我阅过的填空题</a></p>
    <script type="text/javascript">
        // 本题（表中标准答案一行的试题）中我阅过的答案。
        document.getElementById('mine').onclick = function () {
            var g = document.getElementById('GridView1'), t = g && g.rows.length > 1 && g.rows[1].cells.length > 2 ? g.rows[1].cells[2].textContent : '0';
            this.href = 'check2.aspx' + location.search.replace(/&.*$/, '') + '&test=' + encodeURIComponent(t);
        };
    </script>
    </form>
</body>
</html>
