<%@ Page Language="C#" MasterPageFile="~/Page.Master" Inherits="WebExam.Web.jsks" Title="已结束的考试" %>
<asp:Content ContentPlaceHolderID="ContentHead" runat="server">
    <script type="text/javascript">
        function examInfo(id) { window.open('../examInfo.aspx?ei=' + encodeURIComponent(id)); }
        function examInfo_onclick(id) { location = 'editexam.aspx?ei=' + encodeURIComponent(id); }
        function apyj(id) { location = 'apyj.aspx?id=' + encodeURIComponent(id); }
        function checkplan(id) { location = 'checkplan.aspx?id=' + encodeURIComponent(id); }
        function grade(id) { location = 'grade.aspx?id=' + encodeURIComponent(id); }
        function confirmStatic() { return confirm('把随机试卷改为固定试卷吗？'); }
    </script>
</asp:Content>
<asp:Content ContentPlaceHolderID="mainCopy" runat="server">
    <h2>已结束的考试</h2>
    <asp:GridView ID="GridView1" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="15">
        <Columns>
            <asp:BoundField DataField="examId" HeaderText="编号" />
            <asp:BoundField DataField="paperMode" HeaderText="试卷方式" />
            <asp:BoundField DataField="title" HeaderText="试卷" />
            <asp:BoundField DataField="endTime" HeaderText="结束时间" DataFormatString="{0:yyyy-MM-dd HH:mm}" />
            <asp:HyperLinkField Text="查看" />
            <asp:HyperLinkField Text="修改" />
            <asp:CommandField ShowDeleteButton="true" DeleteText="删除" />
            <asp:ButtonField CommandName="staticExam" Text="改为固定试卷" />
            <asp:HyperLinkField Text="分配阅卷" />
            <asp:HyperLinkField Text="阅卷进度" />
            <asp:HyperLinkField Text="等级" />
            <asp:CheckBoxField DataField="random" HeaderText="随机" />
        </Columns>
        <EmptyDataTemplate><p>没有已结束的考试。</p></EmptyDataTemplate>
    </asp:GridView>
</asp:Content>
