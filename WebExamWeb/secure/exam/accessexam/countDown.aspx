<%@ Page Language="C#" Inherits="WebExam.Web.countDown" %>
<html><head id="Head1" runat="server"></head></html>
