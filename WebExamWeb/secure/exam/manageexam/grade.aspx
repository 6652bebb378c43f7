<%@ Page Language="C#" MasterPageFile="~/Page.Master" Inherits="WebExam.Web.grade" Title="成绩等级" %>
<asp:Content ContentPlaceHolderID="ContentHead" runat="server">
    <script type="text/javascript">
        // 填入已有的等级（gradexml.aspx）。
        $(function () {
            $.get('gradexml.aspx' + location.search.replace(/&.*$/, ''), null, null, 'xml').done(function (x) {
                $(x).find('grade').each(function (i) { $('[name=grade' + (i + 1) + ']').val($(this).attr('name')); $('[name=min' + (i + 1) + ']').val($(this).attr('min')); });
            });
        });
    </script>
</asp:Content>
<asp:Content ContentPlaceHolderID="mainCopy" runat="server">
    <h2>考试 <asp:Label ID="L_name" runat="server" /> 的成绩等级</h2>
    <p>从上到下填写等级与该等级的最低分；遇到空的等级名为止。</p>
    <table>
        <tr><th>等级</th><th>最低分</th></tr>
        <tr><td><input name="grade1" /></td><td><input name="min1" /></td></tr>
        <tr><td><input name="grade2" /></td><td><input name="min2" /></td></tr>
        <tr><td><input name="grade3" /></td><td><input name="min3" /></td></tr>
        <tr><td><input name="grade4" /></td><td><input name="min4" /></td></tr>
        <tr><td><input name="grade5" /></td><td><input name="min5" /></td></tr>
    </table>
    <p><asp:Button ID="Butn_save" runat="server" Text="保存" />
        <asp:LinkButton ID="LinkButton_del" runat="server" Text="删除全部等级" OnClick="LinkButton_del_Click" OnClientClick="return confirmdel();" /></p>
</asp:Content>
