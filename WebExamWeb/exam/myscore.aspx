<%@ Page Language="C#" Inherits="WebExam.Web.myscore" %>
<!DOCTYPE html>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>我的成绩</title>
    <link href="/css/site.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript">
        // 看交卷时的答案（getPublicKey.aspx）。
        function mypaper(examId, mode) {
            var me = document.querySelector('[data-user]').getAttribute('data-user');
            window.open('getPublicKey.aspx?ei=' + encodeURIComponent(me) + '&ek=' + encodeURIComponent(examId));
        }
    </script>
</head>
<body>
    <form id="form1" runat="server">
    <h2><asp:Localize ID="Localize1" runat="server" Text="我的成绩" /></h2>
    <asp:GridView ID="GridView1" runat="server" AutoGenerateColumns="false">
        <Columns>
            <asp:BoundField DataField="examId" HeaderText="编号" />
            <asp:BoundField DataField="paperMode" HeaderText="试卷方式" />
            <asp:BoundField DataField="title" HeaderText="试卷" />
            <asp:BoundField DataField="startTime" HeaderText="开始" DataFormatString="{0:yyyy-MM-dd HH:mm}" />
            <asp:BoundField DataField="endTime" HeaderText="结束" DataFormatString="{0:yyyy-MM-dd HH:mm}" />
            <asp:BoundField DataField="score" HeaderText="成绩" />
            <asp:BoundField DataField="ended" HeaderText="状态" />
            <asp:BoundField DataField="submitTime" HeaderText="交卷时间" DataFormatString="{0:yyyy-MM-dd HH:mm}" />
            <asp:TemplateField><ItemTemplate> <asp:Label ID="L_paper" runat="server" /><span data-user="<%# Eval("userId") %>"></span></ItemTemplate></asp:TemplateField>
        </Columns>
        <EmptyDataTemplate><p>没有考试。</p></EmptyDataTemplate>
    </asp:GridView>
    <we:PageNumbersPager ID="PageNumbersPager1" runat="server" />
    <p><a href="enterexam.aspx">我的考试</a></p>
    </form>
</body>
</html>
