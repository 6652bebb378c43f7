<%@ Page Language="C#" Inherits="WebExam.Web.checkGroupXML" %>
