<%@ Page Language="C#" Inherits="WebExam.Web.loadexamineekey" %>
<html><head id="Head1" runat="server"></head></html>
