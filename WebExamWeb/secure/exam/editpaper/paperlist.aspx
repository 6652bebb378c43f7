<%@ Page Language="C#" MasterPageFile="~/Frame.Master" Inherits="WebExam.Web.secure_editpaper_paperlist" Title="我的试卷" %>
<asp:Content ContentPlaceHolderID="ContentHead" runat="server">
    <script type="text/javascript" src="/js/tree.js"></script>
    <script type="text/javascript">
        // 做成练习：记下试卷，选一个科目后按“做成练习”。
        function creatEx(id) {
            $('[name=TB_paperId]').val(id);
            $('#toEx').show();
            xmlTree('#exSubjects', '../../../department/manage/getSubjectChildren.aspx', '0', function (sid, text) {
                $('[name=TB_toSubject]').val(sid);
                $('#exSubject').text(text);
            });
        }
    </script>
</asp:Content>
<asp:Content ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <h3>我的试卷</h3>
    <asp:GridView ID="GridView1" runat="server" AutoGenerateColumns="false">
        <Columns>
            <asp:BoundField DataField="paperId" HeaderText="编号" />
            <asp:BoundField DataField="title" HeaderText="标题" />
            <asp:HyperLinkField Text="编辑" />
            <asp:HyperLinkField Text="新建考试" />
            <asp:HyperLinkField Text="做成练习" />
            <asp:HyperLinkField Text="查看" Target="_blank" />
            <asp:ButtonField CommandName="word" Text="导出 Word" />
            <asp:CommandField ShowDeleteButton="true" DeleteText="删除" />
            <asp:BoundField DataField="subjectName" HeaderText="科目" />
            <asp:BoundField DataField="addTime" HeaderText="时间" DataFormatString="{0:yyyy-MM-dd HH:mm}" />
        </Columns>
        <EmptyDataTemplate><p>还没有试卷。</p></EmptyDataTemplate>
    </asp:GridView>
    <div id="toEx" style="display:none">
        <p>把试卷做成练习，放到科目：<b id="exSubject"></b></p>
        <div id="exSubjects"></div>
        <input type="hidden" name="TB_paperId" />
        <input type="hidden" name="TB_toSubject" />
        <asp:Button ID="Btn_toEx" runat="server" Text="做成练习" />
    </div>
</asp:Content>
