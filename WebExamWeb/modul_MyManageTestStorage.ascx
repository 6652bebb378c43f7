<%@ Control Language="C#" Inherits="WebExam.modul_MyManageTestStorage" %>
<asp:DropDownList ID="DropDownList1" runat="server" />
