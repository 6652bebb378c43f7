<%@ Page Language="C#" Inherits="WebExam.Web.submit" %>
<html><head id="Head1" runat="server"></head></html>
