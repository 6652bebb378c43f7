<%@ Page Language="C#" MasterPageFile="~/Page.Master" Inherits="WebExam.Web.exam_manageexam_carescore" Title="人工评分" %>
<asp:Content ContentPlaceHolderID="mainCopy" runat="server">
    <h2>人工评分：考试 <asp:Label ID="L_examId" runat="server" />，考生 <asp:Label ID="L_userId" runat="server" /></h2>
    <asp:GridView ID="GridView1" runat="server" AutoGenerateColumns="false" DataKeyNames="keyType,testId,keyAddr">
        <Columns>
            <asp:BoundField DataField="testId" HeaderText="试题" />
            <asp:BoundField DataField="keyAddr" HeaderText="空" />
            <asp:BoundField DataField="test" HeaderText="题目" HtmlEncode="false" />
            <asp:BoundField DataField="content" HeaderText="标准答案" />
            <asp:BoundField DataField="answer" HeaderText="考生答案" />
            <asp:TemplateField HeaderText="分数">
                <ItemTemplate>
                    <asp:TextBox ID="TB_score" runat="server" Width="50" Text='<%# Eval("score") %>' /> / <%# Eval("maxScore") %>
                    <asp:RangeValidator ID="RV_score" runat="server" ControlToValidate="TB_score" Type="Double" MinimumValue="0" MaximumValue='<%# Eval("maxScore") %>' ErrorMessage="*" Display="Dynamic" />
                </ItemTemplate>
            </asp:TemplateField>
        </Columns>
        <EmptyDataTemplate><p>考生没有要人工评分的答案（填空题、问答题）。</p></EmptyDataTemplate>
    </asp:GridView>
    <p><asp:Button ID="Btn_save" runat="server" Text="保存分数" /> <asp:HyperLink ID="HL_back" runat="server" Text="返回考生名单" /></p>
</asp:Content>
